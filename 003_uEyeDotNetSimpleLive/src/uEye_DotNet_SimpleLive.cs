/*
 * Shows a live camera image in a WinForms window. The form creates a CameraControl bound to the
 * picture box's handle, asks the camera layer to post messages to the form's own handle, and opens
 * the camera in its constructor. Start Live enables two more message codes and starts capture.
 * WndProc routes message 1280 to HandleUeyeMessage, which either renders the frame into the
 * picture box or stops, closes or reopens the camera, depending on wParam. CameraControl keeps the
 * display handle and the allocated memory id, which OpenCamera and RenderImage share.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Security.Permissions;

using uEyeDotNetUserLayer;

namespace uEye_DotNet_SimpleLive
{
  public class uEye_DotNet_Simple_Live : Form
  {
    private IContainer components;
    private PictureBox DisplayWindow;
    private Button Button_Camera_Open_Freerun;
    private Button Button_Camera_Open_Stop;
    private Button Button_Exit;
    private CameraControl m_CamCtrl;

    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new ComponentResourceManager(typeof(uEye_DotNet_Simple_Live));
      this.DisplayWindow = new PictureBox();
      this.Button_Camera_Open_Freerun = new Button();
      this.Button_Camera_Open_Stop = new Button();
      this.Button_Exit = new Button();
      ((System.ComponentModel.ISupportInitialize)(this.DisplayWindow)).BeginInit();
      this.SuspendLayout();
      // 
      // DisplayWindow
      // 
      this.DisplayWindow.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) 
            | AnchorStyles.Right));
      this.DisplayWindow.BackColor = System.Drawing.SystemColors.ButtonFace;
      this.DisplayWindow.Image = ((System.Drawing.Image)(resources.GetObject("DisplayWindow.Image")));
      this.DisplayWindow.Location = new System.Drawing.Point(12, 1);
      this.DisplayWindow.Name = "DisplayWindow";
      this.DisplayWindow.Size = new System.Drawing.Size(488, 387);
      this.DisplayWindow.SizeMode = PictureBoxSizeMode.CenterImage;
      this.DisplayWindow.TabIndex = 0;
      this.DisplayWindow.TabStop = false;
      this.DisplayWindow.Click += new EventHandler(this.DisplayWindow_Click);
      // 
      // Button_Camera_Open_Freerun
      // 
      this.Button_Camera_Open_Freerun.Location = new System.Drawing.Point(506, 12);
      this.Button_Camera_Open_Freerun.Name = "Button_Camera_Open_Freerun";
      this.Button_Camera_Open_Freerun.Size = new System.Drawing.Size(126, 30);
      this.Button_Camera_Open_Freerun.TabIndex = 4;
      this.Button_Camera_Open_Freerun.Text = "Start Live";
      this.Button_Camera_Open_Freerun.UseVisualStyleBackColor = true;
      this.Button_Camera_Open_Freerun.Click += new EventHandler(this.Button_Camera_Open_Freerun_Click);
      // 
      // Button_Camera_Open_Stop
      // 
      this.Button_Camera_Open_Stop.Location = new System.Drawing.Point(506, 48);
      this.Button_Camera_Open_Stop.Name = "Button_Camera_Open_Stop";
      this.Button_Camera_Open_Stop.Size = new System.Drawing.Size(126, 31);
      this.Button_Camera_Open_Stop.TabIndex = 5;
      this.Button_Camera_Open_Stop.Text = "Stop Live";
      this.Button_Camera_Open_Stop.UseVisualStyleBackColor = true;
      this.Button_Camera_Open_Stop.Click += new EventHandler(this.Button_Camera_Open_Stop_Click);
      // 
      // Button_Exit
      // 
      this.Button_Exit.Location = new System.Drawing.Point(506, 85);
      this.Button_Exit.Name = "Button_Exit";
      this.Button_Exit.Size = new System.Drawing.Size(126, 30);
      this.Button_Exit.TabIndex = 7;
      this.Button_Exit.Text = "Exit";
      this.Button_Exit.UseVisualStyleBackColor = true;
      this.Button_Exit.Click += new EventHandler(this.Button_Exit_Click);
      // 
      // uEye_DotNet_Simple_Live
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(644, 387);
      this.Controls.Add(this.Button_Exit);
      this.Controls.Add(this.Button_Camera_Open_Stop);
      this.Controls.Add(this.Button_Camera_Open_Freerun);
      this.Controls.Add(this.DisplayWindow);
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.Name = "uEye_DotNet_Simple_Live";
      this.Text = "uEye C# Simple Live";
      this.Load += new EventHandler(this.uEye_DotNet_Simple_Live_Load);
      this.FormClosing += new FormClosingEventHandler(this.uEye_DotNet_Simple_Live_FormClosing);
      ((System.ComponentModel.ISupportInitialize)(this.DisplayWindow)).EndInit();
      this.ResumeLayout(false);

    }

    public uEye_DotNet_Simple_Live()
    {
      InitializeComponent();

      // The picture box handle is stored once and used as the render target by every RenderImage
      // call.
      m_CamCtrl = new CameraControl(this.DisplayWindow.Handle.ToInt32());
      // These codes are registered before OpenCamera runs, so their messages reach this form's
      // WndProc from the start.
      m_CamCtrl.EnableMessage(4098, this.Handle.ToInt32());
      m_CamCtrl.EnableMessage(4097, this.Handle.ToInt32());
      
      // Opens the camera and allocates image memory before any button can start capture.
      m_CamCtrl.OpenCamera();
    }

    // Form Load
    private void uEye_DotNet_Simple_Live_Load(object sender, EventArgs e)
    {
    }

    // DisplayWindow_Click
    private void DisplayWindow_Click(object sender, EventArgs e)
    {

    }

    // capture video
    private void Button_Camera_Open_Freerun_Click(object sender, EventArgs e)
    {
      // Codes 0 and 3 are enabled only here, so frame messages start arriving only after the first
      // Start Live.
      m_CamCtrl.EnableMessage(0, this.Handle.ToInt32());
      m_CamCtrl.EnableMessage(3, this.Handle.ToInt32());

      m_CamCtrl.CaptureVideo();
    }

    // stop video
    private void Button_Camera_Open_Stop_Click(object sender, EventArgs e)
    {
      m_CamCtrl.StopVideo();
    }

    private void Button_Load_parameter_Click(object sender, EventArgs e)
    {

    }

    private void Button_Exit_Click(object sender, EventArgs e)
    {
      m_CamCtrl.ExitCamera();
      // Close raises FormClosing, which calls ExitCamera again.
      this.Close();
    }

    private void uEye_DotNet_Simple_Live_FormClosing(object sender, FormClosingEventArgs e)
    {
      m_CamCtrl.ExitCamera();
    }

    // message handler
    [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
    protected override void WndProc(ref Message m)
    {
      // uEye messages
      if (m.Msg == 1280)
      {
        // WParam carries the code that HandleUeyeMessage switches on. The base handler still runs
        // afterwards for every message.
        HandleUeyeMessage(m.WParam.ToInt32(), m.LParam.ToInt32());
      }

      // process the base message
      base.WndProc(ref m);
    }

    // ueye message handler
    void HandleUeyeMessage(int wParam, int lParam)
    {
      // Codes that are not listed fall through to default and do nothing. Code 4098 reopens the
      // camera, which also allocates fresh memory.
      switch (wParam)
      {
        // frame received event
        case 0:
          m_CamCtrl.RenderImage();
          break;

        case 4097:
          m_CamCtrl.StopVideo();
          m_CamCtrl.ExitCamera();
          break;

        case 4096:
          m_CamCtrl.StopVideo();
          m_CamCtrl.ExitCamera();
          break;

        case 4:
          m_CamCtrl.StopVideo();
          break;
      
        case 4098:
          m_CamCtrl.OpenCamera();
          break;

        case 3:
          m_CamCtrl.StopVideo();
          m_CamCtrl.ExitCamera();
          break;

        default:
          break;
      }
    }
  }


  public class CameraControl
  {
    private uEyeDotNetUserLayer.CuEye uEye = new uEyeDotNetUserLayer.CuEye();
    public uEyeDotNetUserLayer.CuEyeUnsafe uEyeUnsafe = new uEyeDotNetUserLayer.CuEyeUnsafe();
    private int m_s32DisplayHandle = 0;
    /// <summary>
    /// Filled through ref by Allocation. RenderImage draws from this memory.
    /// </summary>
    private int m_s32MemId;

    public CameraControl(int s32Display)
    {
      m_s32DisplayHandle = s32Display;
    }

    // just open
    public void OpenCamera()
    {
        uEye.Device.Init(0, 0);
        // Runs after Init, so each reopen overwrites m_s32MemId with a new allocation.
        Allocation();
    }

    // capture video
    public void CaptureVideo()
    {
        uEye.Acquisition.Capture(1);
    }

    // freeze video output
    public void FreezeVideo()
    {
        uEye.Acquisition.Freeze(1);
    }

    public void StopVideo()
    {
        uEye.Acquisition.Stop(1);
    }

    public void ExitCamera()
    {
        uEye.Device.Exit();
    }

    public void EnableMessage(int msg, int hWnd)
    {
        uEye.EnableMessage.Enable(msg, hWnd);
    }

    public void Allocation()
    {
      uEye.Memory.AllocateDefault(ref m_s32MemId, true);
    }

    public void RenderImage()
    {
        // Scales the image to fit the picture box.
        uEye.Display.DisplayImage.Set(m_s32MemId, m_s32DisplayHandle, IDisplayImage.RenderMode.RenderFitToWindow);
    }
  }
}
