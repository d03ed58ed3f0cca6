' Wraps a uEye camera for a live view: Initialize stores the display handle and creates the camera
' objects, OpenCamera connects and allocates image memory, the capture, freeze and stop methods
' control acquisition, and RenderImage draws the buffer into the window. Initialize must run
' first, since every other method goes through uEye.
Imports uEyeDotNetUserLayer

Public Class CameraControl

    Dim uEye As CuEye
    Dim uEyeUnsafe As CuEyeUnsafe

    ''' <summary>
    ''' Image memory ID passed to AllocateDefault and then used by RenderImage to choose the buffer
    ''' to draw.
    ''' </summary>
    Dim m_s32MemId As Integer
    Dim m_s32DisplayHandle As Integer

    Public Sub Initialize(ByVal s32DisplayHandle As Integer)

        m_s32DisplayHandle = s32DisplayHandle

        '
        ' uEye .net object
        '
        uEye = New CuEye()
        uEyeUnsafe = New CuEyeUnsafe()

    End Sub

    Public Sub OpenCamera()

        '
        ' connect to camera
        '
        uEye.Device.Init(0, 0)

        ' Memory is allocated only after Init has connected the camera.
        Allocation()

    End Sub

    Public Sub CaptureVideo()

        '
        ' start live capture
        '
        uEye.Acquisition.Capture(1)
    End Sub

    Public Sub FreezeVideo()

        '
        ' Freeze live capture
        '
        uEye.Acquisition.Freeze(1)

    End Sub

    Public Sub StopVideo()

        '
        ' stop live capture
        '
        uEye.Acquisition.Stop(1)

    End Sub

    Public Sub ExitCamera()

        '
        ' disconnect from camera
        '
        uEye.Device.Exit()

    End Sub

    Public Sub EnableMessage(ByVal Msg As Integer, ByVal hWnd As Integer)

        '
        ' enable frame event message
        '
        uEye.EnableMessage.Enable(Msg, hWnd)

    End Sub

    Public Sub Allocation()

        '
        ' allocate image memory
        '
        uEye.Memory.AllocateDefault(m_s32MemId, True)

    End Sub

    Public Sub RenderImage()

        '
        ' render image into display
        '
        uEye.Display.DisplayImage.Set(m_s32MemId, m_s32DisplayHandle, IDisplayImage.RenderMode.RenderFitToWindow)

    End Sub

End Class
