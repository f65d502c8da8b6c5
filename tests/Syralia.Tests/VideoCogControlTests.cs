/*
 * Plays a ten-frame 32x24 clip in a VideoCogControl inside a shown form. Each test checks
 * playback, stepping, seeking and painting through the frame callback or DrawToBitmap. Each frame
 * the callback receives adds its time to m_Times, and Last reads the newest one. xUnit builds a
 * new instance for each test, so every test gets a fresh form, control and time list, and Dispose
 * closes the form afterwards. Pump keeps the message loop running while the control works.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Syralia;
using Xunit;

public class VideoCogControlTests : IDisposable {
    // Ten frames of 32x24 at 10 frames a second, made once.
    static readonly string Clip = MakeClip();
    /// <summary>
    /// The control is 64x48, twice the clip's size. Frames still reach the callback at 32x24.
    /// </summary>
    readonly Form m_Form = new Form();
    readonly VideoCogControl m_Control = new VideoCogControl { Size = new Size(64, 48) };
    readonly List<double> m_Times = new List<double>();

    static string MakeClip() {
        string path = Path.Combine(Path.GetTempPath(), "clip.avi");
        // Uses ffmpeg's synthetic testsrc source, so no media file has to ship with the tests. It
        // waits for ffmpeg to exit before the path is used.
        Process.Start(new ProcessStartInfo("ffmpeg", "-v error -y -f lavfi -i testsrc=size=32x24:rate=10 -frames:v 10 " + path) { UseShellExecute = false }).WaitForExit();
        return path;
    }

    public VideoCogControlTests() {
        this.m_Form.Controls.Add(this.m_Control);
        this.m_Form.Show();
    }

    public void Dispose() { this.m_Form.Dispose(); }

    /// <summary>
    /// Processes window messages every 5 ms until done() is true, giving up silently after 5
    /// seconds. A wait that times out therefore shows up as a failed assert afterwards, not here.
    /// </summary>
    internal static void Pump(Func<bool> done) {
        var clock = Stopwatch.StartNew();
        while (!done() && clock.ElapsedMilliseconds < 5000) {
            Application.DoEvents();
            System.Threading.Thread.Sleep(5);
        }
    }

    void Open() {
        // The callback is set before the stream is added, because adding a stream starts playback
        // and the 0.0 frame would otherwise be missed.
        this.m_Control.SetFrameCallback((time, buffer, size, width, height) => this.m_Times.Add(time));
        this.m_Control.Streams.Add(new VideoCogStream { GrabberEnabled = true, Source = Clip });
    }

    /// <summary>
    /// Returns -1 before any frame arrives, so waits such as Last &gt;= 0.3 stay false until
    /// playback begins.
    /// </summary>
    double Last { get { return this.m_Times.Count == 0 ? -1 : this.m_Times[this.m_Times.Count - 1]; } }

    [Fact]
    public void StreamPlaysAndHandsEveryFrameToTheCallback() {
        var sizes = new List<int[]>();
        this.m_Control.SetFrameCallback((time, buffer, size, width, height) => { this.m_Times.Add(time); sizes.Add(new[] { size, width, height }); });
        this.m_Control.Streams.Add(new VideoCogStream { GrabberEnabled = true, Source = Clip });
        Assert.True(this.m_Control.Playing);
        Pump(() => this.Last >= 0.9);
        // Times start at 0 and advance 0.1 per frame up to 0.9, so no frame is skipped. Each
        // buffer holds 32*24*3 = 2304 bytes at the clip's own size.
        Assert.Equal(0.0, this.m_Times[0]);
        Assert.Equal(0.9, this.Last, 3);
        for (int i = 1; i < this.m_Times.Count; i++) Assert.Equal(this.m_Times[i - 1] + 0.1, this.m_Times[i], 3);
        Assert.All(sizes, s => Assert.Equal(new[] { 32 * 24 * 3, 32, 24 }, s));
    }

    [Fact]
    public void StopRewindAndStepsMoveByWholeFrames() {
        this.Open();
        Pump(() => this.Last >= 0.3);
        Assert.True(this.m_Control.Stop());
        Assert.False(this.m_Control.Playing);
        // Stop also returns to the first frame and delivers it.
        Assert.Equal(0.0, this.Last);
        this.m_Control.StepForward(3);
        Assert.Equal(0.3, this.Last, 3);
        this.m_Control.StepBackward(2);
        Assert.Equal(0.1, this.Last, 3);
        this.m_Control.StepBackward(5);
        // Stepping clamps at both ends. Going back 5 from 0.1 stops at 0.0, and going forward 20
        // stops at the last frame, 0.9.
        Assert.Equal(0.0, this.Last);
        this.m_Control.StepForward(20);
        Assert.Equal(0.9, this.Last, 3);
        Assert.True(this.m_Control.Rewind());
        Assert.Equal(0.0, this.Last);
        Assert.False(this.m_Control.Playing);
    }

    [Fact]
    public void RewindKeepsPlayingAndFastForwardRunsAhead() {
        this.Open();
        Pump(() => this.Last >= 0.2);
        this.m_Control.Rewind();
        Assert.Equal(0.0, this.Last);
        Assert.True(this.m_Control.Playing);
        var clock = Stopwatch.StartNew();
        this.m_Control.FastForward();
        Pump(() => this.Last >= 0.9);
        // Normal play would take about 0.9 seconds to reach 0.9, so finishing under 0.5 seconds
        // shows fast-forward runs ahead of real time.
        Assert.True(clock.ElapsedMilliseconds < 500);
        this.m_Control.Pause();
        Assert.False(this.m_Control.Playing);
    }

    [Fact]
    public void SecondStreamIsPaintedWhereItsPlaceSaysOverTheFirst() {
        this.m_Control.Streams.Add(new VideoCogStream { Source = Clip });
        // AddStream returns the new stream's index, which is 1 after the first stream.
        Assert.Equal(1, this.m_Control.AddStream(Clip));
        this.m_Control.Pause();
        // Clearing the first stream's source leaves only the second stream to paint.
        this.m_Control.Streams[0].Source = null;
        VideoCogStream second = this.m_Control.Streams[1];
        // Place is given as fractions of the control. On 64x48 this covers x from 32 to 63 and y
        // from 24 to 47, so (40, 30) falls inside and (20, 10) shows the back colour.
        second.Left = 0.5f;
        second.Top = 0.5f;
        second.Width = 0.5f;
        second.Height = 0.5f;
        var picture = new Bitmap(64, 48);
        this.m_Control.DrawToBitmap(picture, new Rectangle(0, 0, 64, 48));
        Assert.Equal(this.m_Control.BackColor.ToArgb(), picture.GetPixel(20, 10).ToArgb());
        Assert.NotEqual(this.m_Control.BackColor.ToArgb(), picture.GetPixel(40, 30).ToArgb());
    }

    [Fact]
    public void SourceThatCantBeOpenedLeavesTheStreamEmpty() {
        this.m_Control.Streams.Add(new VideoCogStream { Source = Path.Combine(Path.GetTempPath(), "missing.avi") });
        // A source that cannot be opened makes both Play and Rewind return false, and the control
        // never starts playing.
        Assert.False(this.m_Control.Play());
        Assert.False(this.m_Control.Rewind());
        Assert.False(this.m_Control.Playing);
    }
}
