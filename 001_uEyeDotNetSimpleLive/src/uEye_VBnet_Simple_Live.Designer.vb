<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uEye_VBnet_Simple_Live
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uEye_VBnet_Simple_Live))
        Me.DisplayWindow = New System.Windows.Forms.PictureBox()
        Me.Start_live = New System.Windows.Forms.Button()
        Me.stop_live = New System.Windows.Forms.Button()
        Me.Exit_Button = New System.Windows.Forms.Button()
        CType(Me.DisplayWindow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DisplayWindow
        '
        Me.DisplayWindow.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DisplayWindow.Image = CType(resources.GetObject("DisplayWindow.Image"), System.Drawing.Image)
        Me.DisplayWindow.Location = New System.Drawing.Point(12, 3)
        Me.DisplayWindow.Name = "DisplayWindow"
        Me.DisplayWindow.Size = New System.Drawing.Size(492, 422)
        Me.DisplayWindow.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.DisplayWindow.TabIndex = 0
        Me.DisplayWindow.TabStop = False
        '
        'Start_live
        '
        Me.Start_live.Location = New System.Drawing.Point(510, 12)
        Me.Start_live.Name = "Start_live"
        Me.Start_live.Size = New System.Drawing.Size(132, 34)
        Me.Start_live.TabIndex = 2
        Me.Start_live.Text = "Start Live"
        Me.Start_live.UseVisualStyleBackColor = True
        '
        'stop_live
        '
        Me.stop_live.Location = New System.Drawing.Point(510, 52)
        Me.stop_live.Name = "stop_live"
        Me.stop_live.Size = New System.Drawing.Size(132, 34)
        Me.stop_live.TabIndex = 3
        Me.stop_live.Text = "Stop Live"
        Me.stop_live.UseVisualStyleBackColor = True
        '
        'Exit_Button
        '
        Me.Exit_Button.Location = New System.Drawing.Point(510, 92)
        Me.Exit_Button.Name = "Exit_Button"
        Me.Exit_Button.Size = New System.Drawing.Size(132, 34)
        Me.Exit_Button.TabIndex = 5
        Me.Exit_Button.Text = "Exit"
        Me.Exit_Button.UseVisualStyleBackColor = True
        '
        'uEye_VBnet_Simple_Live
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(651, 426)
        Me.Controls.Add(Me.Exit_Button)
        Me.Controls.Add(Me.stop_live)
        Me.Controls.Add(Me.Start_live)
        Me.Controls.Add(Me.DisplayWindow)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "uEye_VBnet_Simple_Live"
        Me.Text = "uEye VB.Net Simple Live"
        CType(Me.DisplayWindow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DisplayWindow As System.Windows.Forms.PictureBox
    Friend WithEvents Start_live As System.Windows.Forms.Button
    Friend WithEvents stop_live As System.Windows.Forms.Button
    Friend WithEvents Exit_Button As System.Windows.Forms.Button

End Class
