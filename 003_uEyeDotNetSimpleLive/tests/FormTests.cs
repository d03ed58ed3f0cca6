/*
 * These xUnit tests drive the live-view form through its buttons, and the camera class directly.
 * They then assert on the camera calls and events written to standard error, which the constructor
 * redirects into a StringWriter. Each test gets a fresh form, shown and pumped for 200 ms, so the
 * camera is already opened before any test step. Dispose clears UEYE_EVENTS and closes the form if
 * the test has not. Parallel runs are off because standard error and the environment variable are
 * shared by the whole process.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using uEye_DotNet_SimpleLive;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

// Each test drives the real form as Main runs it and reads what the camera did from its trace.
public class FormTests : IDisposable
{
  readonly StringWriter trace = new StringWriter();
  readonly uEye_DotNet_Simple_Live form;

  public FormTests()
  {
    Console.SetError(trace);
    form = new uEye_DotNet_Simple_Live();
    form.Show();
    Pump(200);
  }

  public void Dispose()
  {
    Environment.SetEnvironmentVariable("UEYE_EVENTS", null);
    if (!form.IsDisposed)
      form.Close();
  }

  /// <summary>
  /// Runs the message loop for about ms milliseconds so that queued clicks, posted events and
  /// paints are handled on this thread. This is needed because no Application.Run loop is running.
  /// </summary>
  static void Pump(int ms)
  {
    DateTime end = DateTime.Now.AddMilliseconds(ms);
    while (DateTime.Now < end)
    {
      Application.DoEvents();
      Thread.Sleep(10);
    }
  }

  void Click(string button) => ((Button)form.Controls[button]).PerformClick();

  /// <summary>
  /// Counts every trace line containing the text, so repeated identical calls each add one.
  /// </summary>
  int Count(string line) => trace.ToString().Split('\n').Count(l => l.Contains(line));

  /// <summary>
  /// Uses an ordinal search starting at from and gives -1 when the text is absent, which makes the
  /// ordering checks below fail.
  /// </summary>
  int Index(string line, int from = 0) => trace.ToString().IndexOf(line, from, StringComparison.Ordinal);

  Control Picture => form.Controls["DisplayWindow"];

  /// <summary>
  /// This is the exact trace line for drawing memory 1 into the picture box at its current full
  /// client size, so only frames scaled to the box are counted.
  /// </summary>
  string Frame => $"Display.DisplayImage.Set(1, {Picture.Handle}, 2, drawn {Picture.ClientSize.Width}x{Picture.ClientSize.Height}) = 0";

  [Fact]
  public void OpenEnablesEventsThenOpensTheCamera()
  {
    int init = Index("Device.Init(0, 0) = 0");
    // Both events must be enabled for the form before Init runs. The lower bound of 0 also rejects
    // a line that is missing.
    Assert.InRange(Index($"EnableMessage.Enable(4098, {form.Handle}) = 0"), 0, init);
    Assert.InRange(Index($"EnableMessage.Enable(4097, {form.Handle}) = 0"), 0, init);
    Assert.True(Index("Memory.AllocateDefault(1, True) = 0") > init);
  }

  [Fact]
  public void StartLiveDrawsFramesScaledToThePictureBox()
  {
    Click("Button_Camera_Open_Freerun");
    Pump(700);
    Assert.True(Count(Frame) >= 3, trace.ToString());
  }

  [Fact]
  public void StopLiveStopsTheFrames()
  {
    // Stop is clicked first, so the final count of two Stop calls includes this one whether or not
    // live capture was running.
    Click("Button_Camera_Open_Stop");
    Click("Button_Camera_Open_Freerun");
    Pump(400);
    Click("Button_Camera_Open_Stop");
    // Lets frames already queued be drawn before counting, so the later equality fails only if
    // drawing continues after Stop.
    Pump(300);
    int drawn = Count(Frame);
    Pump(500);
    Assert.True(drawn >= 2);
    Assert.Equal(drawn, Count(Frame));
    Assert.Equal(2, Count("Acquisition.Stop(1) = 0"));
  }

  [Fact]
  public void ExitAndClosingTheWindowCloseTheCamera()
  {
    Click("Button_Exit");
    Pump(100);
    Assert.True(form.IsDisposed);
    Assert.Equal(1, Count("Device.Exit() = 0"));

    // A second form closed by its window rather than by the Exit button must also call
    // Device.Exit, taking the count to 2.
    var other = new uEye_DotNet_Simple_Live();
    other.Show();
    other.Close();
    Assert.Equal(2, Count("Device.Exit() = 0"));
  }

  [Fact]
  public void CameraEventsCloseAndReopenTheCamera()
  {
    // Set before the Freerun click so that events 4097 and 4098 are raised during this test; the
    // 3000 ms pump gives time for both to arrive.
    Environment.SetEnvironmentVariable("UEYE_EVENTS", "4097,4098");
    Click("Button_Camera_Open_Freerun");
    Pump(3000);
    // Each search starts at the previous match, so the trace must show event 4097, then Exit, then
    // event 4098, in that order.
    int removed = Index($"event 4097 to window {form.Handle}");
    int exit = Index("Device.Exit() = 0", removed);
    int reconnected = Index($"event 4098 to window {form.Handle}", exit);
    Assert.True(removed > 0 && exit > removed && reconnected > exit, trace.ToString());
    Assert.True(Index("Device.Init(0, 0) = 0", reconnected) > reconnected);
    // After reopening, the test expects memory id 2 rather than a restarted 1.
    Assert.True(Index("Memory.AllocateDefault(2, True) = 0", reconnected) > reconnected);
  }

  [Fact]
  public void FreezeVideoCapturesOneFrame()
  {
    // Uses the camera class without the form and enables event 0 for the picture box, so a single
    // Freeze should give exactly one capture and one event.
    var camera = new CameraControl(Picture.Handle.ToInt32());
    camera.EnableMessage(0, Picture.Handle.ToInt32());
    camera.OpenCamera();
    camera.FreezeVideo();
    Pump(200);
    camera.ExitCamera();
    Assert.Equal(1, Count("Acquisition.Freeze(1) = 0"));
    Assert.Equal(1, Count($"event 0 to window {Picture.Handle}"));
  }
}
