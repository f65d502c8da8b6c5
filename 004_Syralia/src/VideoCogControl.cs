/*
 * A control that plays its streams together and paints their frames, later streams over earlier
 * ones. The clock is a Windows Forms timer, so the frame callback runs on the UI thread. Audio,
 * capture devices and a separate video renderer are not part of it: Debug, DesignPreview,
 * Fullscreen, Mute, OutputFile, Recording and VideoRenderer only keep their values.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace Syralia {
    /// <summary>
    /// Receives each frame shown of a stream whose GrabberEnabled is true: its time in seconds
    /// from the start of the stream and its buffer, which the callback may change in place.
    /// </summary>
    public delegate void DelegateFrameCallback(double SampleTime, System.IntPtr pBuffer, int BufferSize, int Width, int Height);

    public class VideoCogControl : UserControl {
        readonly Timer m_Timer = new Timer { Interval = 10 };
        readonly System.Diagnostics.Stopwatch m_Clock = System.Diagnostics.Stopwatch.StartNew();
        double m_LastTick;
        double m_Rate = 1.0;
        bool m_Playing;
        internal DelegateFrameCallback FrameCallback;

        public VideoCogControl() {
            this.Streams = new BindingList<VideoCogStream>();
            this.Streams.ListChanged += this.Streams_ListChanged;
            this.m_Timer.Tick += this.Timer_Tick;
            this.DoubleBuffered = true;
        }

        /// <summary>
        /// A stream added here opens its source and plays it.
        /// </summary>
        public BindingList<VideoCogStream> Streams { get; }
        public bool Debug { get; set; }
        public bool DesignPreview { get; set; }
        public bool Fullscreen { get; set; }
        public bool Mute { get; set; }
        public string OutputFile { get; set; }
        public bool Recording { get; set; }
        public string VideoRenderer { get; set; }

        public bool Playing { get { return this.m_Playing; } set { if (value) this.Play(); else this.Pause(); } }

        /// <summary>
        /// Adds a full-area stream with the given source at the end and returns its index.
        /// </summary>
        public int AddStream(string url) {
            this.Streams.Add(new VideoCogStream { Source = url });
            return this.Streams.Count - 1;
        }

        public void SetFrameCallback(DelegateFrameCallback callback) { this.FrameCallback = callback; }

        /// <summary>
        /// Plays at the normal rate from where each stream stands; false when no stream has a
        /// source.
        /// </summary>
        public bool Play() { return this.Run(1.0); }

        /// <summary>
        /// Plays on at four times the normal rate until Play, Pause or Stop.
        /// </summary>
        public void FastForward() { this.Run(4.0); }

        bool Run(double rate) {
            bool open = false;
            foreach (VideoCogStream stream in this.Streams) open |= stream.IsOpen;
            if (!open) return false;
            this.m_Rate = rate;
            this.m_Playing = true;
            this.m_LastTick = this.m_Clock.Elapsed.TotalSeconds;
            this.m_Timer.Start();
            return true;
        }

        public void Pause() {
            this.m_Playing = false;
            this.m_Timer.Stop();
        }

        /// <summary>
        /// Stops and goes back to the first frame.
        /// </summary>
        public bool Stop() {
            this.Pause();
            return this.Rewind();
        }

        /// <summary>
        /// Goes back to the first frame, playing on if the control was playing.
        /// </summary>
        public bool Rewind() {
            bool moved = false;
            foreach (VideoCogStream stream in this.Streams) moved |= stream.Seek(0);
            return moved;
        }

        /// <summary>
        /// Pauses, then shows the frame n frames on in each stream.
        /// </summary>
        public void StepForward(int n) {
            this.Pause();
            foreach (VideoCogStream stream in this.Streams) stream.Seek(stream.FrameIndex + n);
        }

        public void StepBackward(int n) {
            this.Pause();
            foreach (VideoCogStream stream in this.Streams) stream.Seek(System.Math.Max(0, stream.FrameIndex - n));
        }

        void Streams_ListChanged(object sender, ListChangedEventArgs e) {
            if (e.ListChangedType == ListChangedType.ItemAdded) this.Streams[e.NewIndex].Attach(this);
        }

        void Timer_Tick(object sender, System.EventArgs e) {
            double now = this.m_Clock.Elapsed.TotalSeconds;
            foreach (VideoCogStream stream in this.Streams) stream.Advance((now - this.m_LastTick) * this.m_Rate);
            this.m_LastTick = now;
        }

        protected override void OnPaint(PaintEventArgs e) {
            base.OnPaint(e);
            foreach (VideoCogStream stream in this.Streams) stream.Paint(e.Graphics, this.ClientSize);
        }

        protected override void Dispose(bool disposing) {
            if (disposing) {
                this.m_Timer.Dispose();
                foreach (VideoCogStream stream in this.Streams) stream.Close();
            }
            base.Dispose(disposing);
        }
    }
}
