/*
 * One picture in a VideoCogControl: its source, where it is drawn (Left, Top, Width, Height as
 * fractions of the control's client area) and whether its frames go to the control's frame
 * callback. Each stream keeps one frame buffer, 24 bits a pixel, blue first, rows bottom-up and
 * exactly Width*3 bytes long, which stays valid after the callback returns. What the buffer holds
 * after the callback is copied upright into the bitmap that the control paints.
 */
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

namespace Syralia {
    public class VideoCogStream {
        float m_Left;
        float m_Top;
        float m_Width = 1.0f;
        float m_Height = 1.0f;
        string m_Source;
        VideoCogControl m_Control;
        FfmpegSource m_Decoder;
        byte[] m_Frame;
        GCHandle m_Pin;
        Bitmap m_Bitmap;
        int m_FrameIndex;
        double m_Time;

        public bool GrabberEnabled { get; set; }
        public float Left { get { return this.m_Left; } set { this.m_Left = value; this.Repaint(); } }
        public float Top { get { return this.m_Top; } set { this.m_Top = value; this.Repaint(); } }
        public float Width { get { return this.m_Width; } set { this.m_Width = value; this.Repaint(); } }
        public float Height { get { return this.m_Height; } set { this.m_Height = value; this.Repaint(); } }

        /// <summary>
        /// On a stream that is in a control, a new source is opened and played at once.
        /// </summary>
        public string Source { get { return this.m_Source; } set { this.m_Source = value; this.Open(); } }
        public void SetSource(string url) { this.Source = url; }

        internal bool IsOpen { get { return this.m_Decoder != null; } }

        internal void Attach(VideoCogControl control) {
            this.m_Control = control;
            this.Open();
        }

        /// <summary>
        /// A source that can't be opened leaves the stream empty.
        /// </summary>
        void Open() {
            if (this.m_Control == null) return;
            this.Close();
            this.Repaint();
            if (string.IsNullOrEmpty(this.m_Source)) return;
            try {
                this.m_Decoder = new FfmpegSource(this.m_Source);
            } catch (System.IO.IOException) {
                return;
            }
            this.m_Frame = new byte[this.m_Decoder.Width * this.m_Decoder.Height * 3];
            this.m_Pin = GCHandle.Alloc(this.m_Frame, GCHandleType.Pinned);
            this.m_Bitmap = new Bitmap(this.m_Decoder.Width, this.m_Decoder.Height, PixelFormat.Format24bppRgb);
            this.m_FrameIndex = -1;
            this.Seek(0);
            this.m_Control.Play();
        }

        internal void Close() {
            if (this.m_Decoder == null) return;
            this.m_Decoder.Dispose();
            this.m_Decoder = null;
            this.m_Bitmap.Dispose();
            this.m_Bitmap = null;
            this.m_Pin.Free();
        }

        /// <summary>
        /// Shows the given frame, or the last one when the source ends before it. Moving back
        /// restarts decoding there; moving on reads forward.
        /// </summary>
        internal bool Seek(int frame) {
            if (this.m_Decoder == null) return false;
            if (frame <= this.m_FrameIndex) {
                this.m_Decoder.Seek(frame);
                this.m_FrameIndex = frame - 1;
            }
            this.ReadTo(frame);
            this.m_Time = this.m_FrameIndex / this.m_Decoder.FrameRate;
            this.Show();
            return true;
        }

        internal int FrameIndex { get { return this.m_FrameIndex; } }

        /// <summary>
        /// Moves the stream's clock on and shows the frame that is due, if a new one is.
        /// </summary>
        internal void Advance(double seconds) {
            if (this.m_Decoder == null) return;
            this.m_Time += seconds;
            if (this.ReadTo((int)(this.m_Time * this.m_Decoder.FrameRate))) this.Show();
        }

        bool ReadTo(int frame) {
            bool read = false;
            while (this.m_FrameIndex < frame && this.m_Decoder.Read(this.m_Frame)) {
                this.m_FrameIndex++;
                read = true;
            }
            return read;
        }

        /// <summary>
        /// Hands the frame to the callback, which may change it, then copies it into the bitmap,
        /// first buffer row last, and has the control paint it.
        /// </summary>
        void Show() {
            int width = this.m_Decoder.Width, height = this.m_Decoder.Height;
            if (this.GrabberEnabled && this.m_Control.FrameCallback != null) {
                this.m_Control.FrameCallback(this.m_FrameIndex / this.m_Decoder.FrameRate, this.m_Pin.AddrOfPinnedObject(), this.m_Frame.Length, width, height);
            }
            BitmapData data = this.m_Bitmap.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb);
            for (int row = 0; row < height; row++) {
                Marshal.Copy(this.m_Frame, row * width * 3, data.Scan0 + (height - 1 - row) * data.Stride, width * 3);
            }
            this.m_Bitmap.UnlockBits(data);
            this.Repaint();
        }

        void Repaint() {
            if (this.m_Control != null) this.m_Control.Invalidate();
        }

        /// <summary>
        /// Draws the frame into this stream's part of the area.
        /// </summary>
        internal void Paint(Graphics graphics, Size area) {
            if (this.m_Bitmap == null) return;
            graphics.DrawImage(this.m_Bitmap, this.m_Left * area.Width, this.m_Top * area.Height, this.m_Width * area.Width, this.m_Height * area.Height);
        }
    }
}
