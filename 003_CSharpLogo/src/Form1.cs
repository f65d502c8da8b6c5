/*
 * Plays a video in a single full-size stream and passes each grabbed frame through a TGA overlay
 * filter. Load configures the overlay, turns on grabbing, registers FrameCallback and then sets
 * the source, and the callback then receives every frame. A mouse press rewinds and replays the
 * video.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Syralia;

namespace CSharpLogo
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public partial class Form1 : System.Windows.Forms.Form
	{
		// Designer
		private Syralia.VideoCogControl videoCogControl1;

		public Form1()
		{
			// The overlay is created before InitializeComponent, so it already exists when the
			// Load handler configures it.
			this.simplTGA = new Syralia.MSimplTGA();
			components = null;

			// initialise all the Windows Forms Controls
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			Syralia.VideoCogStream videoCogStream1 = new Syralia.VideoCogStream();
			this.videoCogControl1 = new Syralia.VideoCogControl();
			this.SuspendLayout();
			// 
			// videoCogControl1
			// 
			this.videoCogControl1.BackColor = System.Drawing.SystemColors.Control;
			this.videoCogControl1.Debug = false;
			this.videoCogControl1.DesignPreview = false;
			this.videoCogControl1.Fullscreen = false;
			this.videoCogControl1.Location = new System.Drawing.Point(8, 8);
			this.videoCogControl1.Mute = false;
			this.videoCogControl1.Name = "videoCogControl1";
			this.videoCogControl1.OutputFile = null;
			this.videoCogControl1.Playing = false;
			this.videoCogControl1.Recording = false;
			this.videoCogControl1.Size = new System.Drawing.Size(272, 240);
			videoCogStream1.GrabberEnabled = false;
			videoCogStream1.Height = 1F;
			videoCogStream1.Left = 0F;
			videoCogStream1.Top = 0F;
			videoCogStream1.Width = 1F;
			this.videoCogControl1.Streams.Add(videoCogStream1);
			this.videoCogControl1.TabIndex = 0;
			this.videoCogControl1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.videoCogControl1_MouseDown);
			// 
			// Form1
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(292, 260);
			this.Controls.Add(this.videoCogControl1);
			this.Name = "Form1";
			this.Text = "Form1";
			this.Load += new System.EventHandler(this.Form1_Load);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		static void Main() 
		{
			Application.Run(new Form1());
		}

		private void Form1_Load(object sender, System.EventArgs e)
		{
			simplTGA.Filename = "c:\\logo.tga";
			simplTGA.X = 0.5;
			simplTGA.Y = 0.5;
			simplTGA.Opacity = 255;

			// Grabbing is switched on and the callback registered before the source is assigned.
			videoCogControl1.Streams[0].GrabberEnabled = true;

			videoCogControl1.SetFrameCallback(new Syralia.DelegateFrameCallback(this.FrameCallback));
			videoCogControl1.Streams[0].Source = "c:\\skiing.avi";
		}

		/// <summary>
		/// SampleTime and BufferSize go unused. Only the frame pointer and dimensions reach the
		/// filter, which works on the buffer directly.
		/// </summary>
		private void FrameCallback(double SampleTime, IntPtr pBuffer, int BufferSize, int Width, int Height)
		{
			simplTGA.Apply(pBuffer, Width, Height);
		}

		private void videoCogControl1_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// Rewinding first makes Play start again from the beginning.
			videoCogControl1.Rewind();
			videoCogControl1.Play();
		}
	}
}
