' Shows a camera's live image in a Windows form through a CameraControl object. On load, the form
' creates the control, binds it to the picture box's window handle, registers this form to receive
' four notification codes, and opens the camera. Buttons start or stop capture or shut the camera
' down. Each notification arrives as a window message with ID &H500, and WndProc passes its WParam
' code to HandleUeyeMessage, which renders a frame or stops, closes or reopens the camera.
Imports Microsoft.VisualBasic
Imports System.Security.Permissions

Public Class uEye_VBnet_Simple_Live
    Dim m_CamCtrl As CameraControl

    Private Sub uEye_VBnet_Simple_Live_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Create an instance of CameraControl Class
        m_CamCtrl = New CameraControl
       
        ' Set the handle of the picture box for display
        m_CamCtrl.Initialize(DisplayWindow.Handle.ToInt32)

        ' Set Notifiy Message
        m_CamCtrl.EnableMessage(4098, Me.Handle.ToInt32)
        m_CamCtrl.EnableMessage(4097, Me.Handle.ToInt32)

        m_CamCtrl.OpenCamera()
        

    End Sub

    Private Sub DisplayWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayWindow.Click

    End Sub

    Private Sub Camera_Open_Freerun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Start_live.Click
        ' Codes 0 and 3 are registered again before each start or stop. HandleUeyeMessage renders
        ' a frame on 0 and stops and closes the camera on 3.
        m_CamCtrl.EnableMessage(0, Me.Handle.ToInt32)
        m_CamCtrl.EnableMessage(3, Me.Handle.ToInt32)
        m_CamCtrl.CaptureVideo()
    End Sub

    Private Sub Camera_Open_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stop_live.Click
        m_CamCtrl.EnableMessage(0, Me.Handle.ToInt32)
        m_CamCtrl.EnableMessage(3, Me.Handle.ToInt32)
        m_CamCtrl.StopVideo()
    End Sub

    Private Sub Exit_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exit_Button.Click
        ' Close raises FormClosing, so ExitCamera runs a second time on this path.
        m_CamCtrl.ExitCamera()
        Me.Close()
    End Sub
    Private Sub uEye_VBnet_Simple_Live_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_CamCtrl.ExitCamera()
    End Sub
    Private Sub Load_Parameter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Only this message ID is intercepted. Every message still reaches the base WndProc.
        Const WM_Ueye As Integer = &H500
        Select Case m.Msg
            Case WM_Ueye
                HandleUeyeMessage(m.WParam.ToInt32, m.LParam.ToInt32)
        End Select
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' wParam holds the notification code, and lParam is ignored.
    ''' </summary>
    Public Sub HandleUeyeMessage(ByVal wParam As Integer, _
                          ByVal lParam As Integer)
        Select Case wParam
            Case 0
                m_CamCtrl.RenderImage()
            Case 0
                m_CamCtrl.RenderImage()
            Case 4097
                m_CamCtrl.StopVideo()
                m_CamCtrl.ExitCamera()
            Case 4096
                m_CamCtrl.StopVideo()
                m_CamCtrl.ExitCamera()
            Case 4
                m_CamCtrl.StopVideo()
            Case 4098
                m_CamCtrl.OpenCamera()
            Case 3
                m_CamCtrl.StopVideo()
                m_CamCtrl.ExitCamera()
        End Select
    End Sub

End Class
