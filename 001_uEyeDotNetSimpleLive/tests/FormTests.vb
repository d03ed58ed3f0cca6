Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports uEye_DotNet_SimpleLive
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test drives the real form as the program opens it and reads what the camera did from its trace.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Console.SetError in the constructor sends standard error here, so every assertion reads the
    ''' camera calls and events from this one shared trace.
    ''' </summary>
    Dim trace As New StringWriter()
    Dim form As uEye_VBnet_Simple_Live

    ''' <summary>
    ''' Each test gets a fresh form; pumping 200 ms lets the form's startup code run and open the
    ''' camera before any assertion reads the trace.
    ''' </summary>
    Public Sub New()
        Console.SetError(trace)
        form = New uEye_VBnet_Simple_Live()
        form.Show()
        Pump(200)
    End Sub

    ''' <summary>
    ''' Clearing UEYE_EVENTS keeps one test's injected events out of later tests; the Exit test has
    ''' already disposed its form, hence the check.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("UEYE_EVENTS", Nothing)
        If Not form.IsDisposed Then form.Close()
    End Sub

    ''' <summary>
    ''' Window messages and timers run only while this thread pumps messages, so tests wait here
    ''' instead of sleeping; the 10 ms sleep avoids a busy spin.
    ''' </summary>
    Shared Sub Pump(ByVal ms As Integer)
        Dim finish As DateTime = DateTime.Now.AddMilliseconds(ms)
        While DateTime.Now < finish
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    Sub Click(ByVal button As String)
        CType(form.Controls(button), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' This counts matching lines, so each drawn frame counts once even though the frame lines are
    ''' identical.
    ''' </summary>
    Function Count(ByVal line As String) As Integer
        Return trace.ToString().Split(ControlChars.Lf).Count(Function(l) l.Contains(line))
    End Function

    ''' <summary>
    ''' This returns -1 when the text is absent; from lets ordering checks search only after an
    ''' earlier match.
    ''' </summary>
    Function Index(ByVal line As String, Optional ByVal from As Integer = 0) As Integer
        Return trace.ToString().IndexOf(line, from, StringComparison.Ordinal)
    End Function

    ReadOnly Property Picture As Control
        Get
            Return form.Controls("DisplayWindow")
        End Get
    End Property

    ''' <summary>
    ''' This is the trace line expected for one frame scaled to the picture box's current client
    ''' area; a 320x240 client gives "drawn 320x240".
    ''' </summary>
    ReadOnly Property Frame As String
        Get
            Return String.Format("Display.DisplayImage.Set(1, {0}, 2, drawn {1}x{2}) = 0", Picture.Handle, Picture.ClientSize.Width, Picture.ClientSize.Height)
        End Get
    End Property

    <Fact>
    Public Sub OpenEnablesEventsThenOpensTheCamera()
        Dim init As Integer = Index("Device.Init(0, 0) = 0")
        ' The range 0 to init requires each enable to be present and logged before Device.Init.
        Assert.InRange(Index(String.Format("EnableMessage.Enable(4098, {0}) = 0", form.Handle)), 0, init)
        Assert.InRange(Index(String.Format("EnableMessage.Enable(4097, {0}) = 0", form.Handle)), 0, init)
        Assert.True(Index("Memory.AllocateDefault(1, True) = 0") > init)
    End Sub

    <Fact>
    Public Sub StartLiveDrawsFramesScaledToThePictureBox()
        Click("Start_live")
        Pump(700)
        Assert.True(Count(Frame) >= 3, trace.ToString())
    End Sub

    <Fact>
    Public Sub StopLiveStopsTheFrames()
        ' Stop is clicked before any start too, so Acquisition.Stop appears exactly twice.
        Click("stop_live")
        Click("Start_live")
        Pump(400)
        Click("stop_live")
        ' The first wait lets in-flight frames land before the snapshot; the next 500 ms must add
        ' none.
        Pump(300)
        Dim drawn As Integer = Count(Frame)
        Pump(500)
        Assert.True(drawn >= 2)
        Assert.Equal(drawn, Count(Frame))
        Assert.Equal(2, Count("Acquisition.Stop(1) = 0"))
    End Sub

    <Fact>
    Public Sub ExitAndClosingTheWindowCloseTheCamera()
        Click("Exit_Button")
        Pump(100)
        Assert.True(form.IsDisposed)
        Assert.Equal(1, Count("Device.Exit() = 0"))

        ' Closing a second window must log its own Device.Exit into the same trace, raising the
        ' count to two.
        Dim other As New uEye_VBnet_Simple_Live()
        other.Show()
        other.Close()
        Assert.Equal(2, Count("Device.Exit() = 0"))
    End Sub

    <Fact>
    Public Sub CameraEventsCloseAndReopenTheCamera()
        Environment.SetEnvironmentVariable("UEYE_EVENTS", "4097,4098")
        Click("Start_live")
        Pump(3000)
        Dim removed As Integer = Index(String.Format("event 4097 to window {0}", form.Handle))
        ' Math.Max keeps the start index valid when an earlier search returned -1, leaving the
        ' failure to the assertion below.
        Dim closed As Integer = Index("Device.Exit() = 0", Math.Max(removed, 0))
        Dim reconnected As Integer = Index(String.Format("event 4098 to window {0}", form.Handle), Math.Max(closed, 0))
        Assert.True(removed > 0 AndAlso closed > removed AndAlso reconnected > closed, trace.ToString())
        Assert.True(Index("Device.Init(0, 0) = 0", reconnected) > reconnected)
        ' After the reconnect, the camera is opened again and allocates memory a second time.
        Assert.True(Index("Memory.AllocateDefault(2, True) = 0", reconnected) > reconnected)
    End Sub

    <Fact>
    Public Sub FreezeVideoCapturesOneFrame()
        ' This drives the camera class directly without the form's buttons, with message 0 routed
        ' to the picture box.
        Dim camera As New CameraControl()
        camera.Initialize(Picture.Handle.ToInt32())
        camera.EnableMessage(0, Picture.Handle.ToInt32())
        camera.OpenCamera()
        camera.FreezeVideo()
        Pump(200)
        camera.ExitCamera()
        Assert.Equal(1, Count("Acquisition.Freeze(1) = 0"))
        Assert.Equal(1, Count(String.Format("event 0 to window {0}", Picture.Handle)))
    End Sub

End Class
