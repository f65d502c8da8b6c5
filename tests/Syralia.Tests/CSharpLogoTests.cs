/*
 * Checks what the CSharpLogo form actually paints. It runs the form from media/, lets the video
 * play for half a second, pauses it and copies the control's picture into a 320x240 bitmap. The
 * expected pixels come from the same logo, applied on its own by MSimplTGA to a black frame at the
 * centre. Each channel must match within 1.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using Syralia;
using Xunit;

public unsafe class CSharpLogoTests {
    [Fact]
    public void ShownFramesCarryTheLogoAtTheCentre() {
        // The program starts in media/, where run.sh puts c:\skiing.avi and c:\logo.tga.
        Environment.CurrentDirectory = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../media");
        using (var form = new CSharpLogo.Form1()) {
            form.Show();
            var control = (VideoCogControl)form.Controls[0];
            control.Size = new Size(320, 240);
            var clock = Stopwatch.StartNew();
            VideoCogControlTests.Pump(() => clock.ElapsedMilliseconds > 500);
            Assert.True(control.Playing);
            control.Pause();
            var picture = new Bitmap(320, 240);
            control.DrawToBitmap(picture, new Rectangle(0, 0, 320, 240));
            // The same logo over a black frame: over any pixel the blend differs by at most 1.
            byte[] expected = new byte[320 * 240 * 3];
            fixed (byte* p = expected) new MSimplTGA { Filename = "c:\\logo.tga", X = 0.5, Y = 0.5 }.Apply((IntPtr)p, 320, 240);
            // Covers a 96 by 64 block that starts at the centre, where X = Y = 0.5 puts the logo's
            // lower-left corner, and runs right and up.
            for (int y = 120; y < 184; y++) {
                for (int x = 160; x < 256; x++) {
                    // Bitmap rows run top-down but frame rows run bottom-up, so frame row y is
                    // bitmap row 239 - y. For example, y = 120 reads bitmap row 119. Byte i is
                    // blue, i + 1 green and i + 2 red.
                    Color shown = picture.GetPixel(x, 239 - y);
                    int i = (y * 320 + x) * 3;
                    Assert.InRange(shown.B - expected[i], -1, 1);
                    Assert.InRange(shown.G - expected[i + 1], -1, 1);
                    Assert.InRange(shown.R - expected[i + 2], -1, 1);
                }
            }
        }
    }
}
