/*
 * Drives the native image filters on small hand-built frames and checks the exact bytes they
 * leave. Each filter is pinned and applied through Apply. Results are read back with Pixel or
 * bounded with Changed, always with y counted up from the bottom row. The TGA tests write their
 * own tiny files with WriteTga. Their expectations are computed with Blend, which reproduces the
 * filters' integer alpha arithmetic, so a change to that rounding changes every expected value.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using Syralia;
using Xunit;

public unsafe class FilterTests {
    // Frames are 24-bit, blue first, rows bottom-up, Width*3 bytes a row.
    static byte[] Frame(int width, int height, byte value) {
        byte[] frame = new byte[width * height * 3];
        for (int i = 0; i < frame.Length; i++) frame[i] = value;
        return frame;
    }

    /// <summary>
    /// Pins the array only for the length of the call, because the filter writes straight through
    /// the raw pointer.
    /// </summary>
    static void Apply(MSimplFilter filter, byte[] frame, int width, int height) {
        fixed (byte* p = frame) filter.Apply((IntPtr)p, width, height);
    }

    static byte[] Pixel(byte[] frame, int width, int x, int y) {
        return new[] { frame[(y * width + x) * 3], frame[(y * width + x) * 3 + 1], frame[(y * width + x) * 3 + 2] };
    }

    [Fact]
    public void GrayscaleWeighsBlueGreenAndRed() {
        // Pure red becomes 76, pure blue 29 and pure green 149. Those are about 0.30, 0.11 and
        // 0.59 of 255.
        byte[] frame = { 0, 0, 255, 255, 0, 0, 0, 255, 0 };
        Apply(new MSimplGrayscale(), frame, 3, 1);
        Assert.Equal(new byte[] { 76, 76, 76, 29, 29, 29, 149, 149, 149 }, frame);
    }

    [Fact]
    public void LineBlendsItsColorAndIsClippedToTheFrame() {
        // The line filter's state lives in 56 bytes of stack, which the Module functions read and
        // write through the SimplFilter and SimplLine pointer casts.
        byte* line = stackalloc byte[56];
        // Over a background of 100 at alpha 128, red 200 becomes (100*128 + 100*256) >> 8 = 150
        // and blue 50 becomes 75. That shows the colour is stored in blue, green, red order.
        Module.SimplFilter_SetColor((SimplFilter*)line, 200, 100, 50, 128);
        byte[] frame = Frame(10, 5, 100);
        // Thirty zero bytes after the frame catch any write past its end, including one from the
        // line that runs to y = 9.
        byte[] guarded = new byte[frame.Length + 30];
        Array.Copy(frame, guarded, frame.Length);
        fixed (byte* p = guarded) {
            // Runs from x = -5 to 20 on row 2, so it must be clipped on both sides to columns 0
            // through 9.
            Module.SimplLine_SetPos((SimplLine*)line, -5, 2, 20, 2);
            Module.SimplLine_Process((SimplLine*)line, p, 10, 5);
            Module.SimplLine_SetPos((SimplLine*)line, 5, 3, 5, 9);
            Module.SimplLine_Process((SimplLine*)line, p, 10, 5);
            Module.SimplLine_SetPos((SimplLine*)line, 9, 4, 9, 3);
            Module.SimplLine_Process((SimplLine*)line, p, 10, 5);
            Module.SimplLine_SetPos((SimplLine*)line, 2, 0, 3, 1);
            Module.SimplLine_Process((SimplLine*)line, p, 10, 5);
            Module.SimplLine_SetPos((SimplLine*)line, 8, 0, 7, 1);
            Module.SimplLine_Process((SimplLine*)line, p, 10, 5);
        }
        // The sloped lines cover (2,0) (2,1) (3,1) and (7,1) (7,0) (8,0), written as x*10+y.
        int[] sloped = { 20, 21, 31, 71, 70, 80 };
        for (int y = 0; y < 5; y++) {
            for (int x = 0; x < 10; x++) {
                // No two of the five lines share a pixel, so every covered pixel is blended
                // exactly once. A pixel drawn twice would end up darker than 75.
                bool covered = y == 2 || ((x == 5 || x == 9) && y >= 3) || Array.IndexOf(sloped, x * 10 + y) >= 0;
                Assert.Equal(covered ? new byte[] { 75, 100, 150 } : new byte[] { 100, 100, 100 }, Pixel(guarded, 10, x, y));
            }
        }
        // The guard bytes must still be zero, so nothing was drawn past the frame.
        for (int i = frame.Length; i < guarded.Length; i++) Assert.Equal(0, guarded[i]);
    }

    // A 2x2 TGA: bottom-left, bottom-right, top-left, top-right as blue, green, red, alpha.
    static readonly byte[][] Logo = { new byte[] { 10, 20, 30, 255 }, new byte[] { 40, 50, 60, 255 }, new byte[] { 70, 80, 90, 0 }, new byte[] { 100, 110, 120, 128 } };

    /// <summary>
    /// The header is 18 bytes: image type 2 (uncompressed true colour), a width and height of 2,
    /// the bit depth, and descriptor bit 0x20 for top-down rows. Putting bits and topDown in the
    /// file name keeps the variants from overwriting one another.
    /// </summary>
    static string WriteTga(int bits, bool topDown) {
        string path = Path.Combine(Path.GetTempPath(), "logo" + bits + topDown + ".tga");
        using (var writer = new BinaryWriter(File.Create(path))) {
            writer.Write(new byte[] { 0, 0, 2, 0, 0, 0, 0, 0, 0, 0, 0, 0, 2, 0, 2, 0, (byte)bits, (byte)(topDown ? 0x20 : 0) });
            // A top-down file stores the top row (entries 2 and 3) first. A 24-bit file keeps only
            // the first three bytes of each entry, so it drops alpha.
            int[] order = topDown ? new[] { 2, 3, 0, 1 } : new[] { 0, 1, 2, 3 };
            foreach (int i in order) writer.Write(Logo[i], 0, bits / 8);
        }
        return path;
    }

    /// <summary>
    /// Reproduces the filter's rounding, so full alpha is not exact. For example, Blend(10, 0, 255)
    /// = 2550 &gt;&gt; 8 = 9.
    /// </summary>
    static byte Blend(int image, int pixel, int alpha) {
        return (byte)(((image - pixel) * alpha + pixel * 256) >> 8);
    }

    [Fact]
    public void TgaIsBlendedAtXAndYFromTheLowerLeftAndClipped() {
        var tga = new MSimplTGA { Filename = WriteTga(24, false), X = 0.5, Y = 0.5 };
        byte[] frame = Frame(10, 10, 0);
        Apply(tga, frame, 10, 10);
        // On a 10x10 frame, X = Y = 0.5 puts the image's bottom-left pixel at (5, 5) and its
        // top-right pixel at (6, 6). The column to the left stays black.
        Assert.Equal(new byte[] { Blend(10, 0, 255), Blend(20, 0, 255), Blend(30, 0, 255) }, Pixel(frame, 10, 5, 5));
        Assert.Equal(new byte[] { Blend(100, 0, 255), Blend(110, 0, 255), Blend(120, 0, 255) }, Pixel(frame, 10, 6, 6));
        Assert.Equal(new byte[] { 0, 0, 0 }, Pixel(frame, 10, 4, 5));

        // At 0.9 only the bottom-left pixel lands inside the frame, at (9, 9). Its three channels
        // are the only nonzero bytes.
        tga.X = 0.9;
        tga.Y = 0.9;
        frame = Frame(10, 10, 0);
        Apply(tga, frame, 10, 10);
        Assert.Equal(new byte[] { Blend(10, 0, 255), Blend(20, 0, 255), Blend(30, 0, 255) }, Pixel(frame, 10, 9, 9));
        Assert.Equal(3, Array.FindAll(frame, b => b != 0).Length);
    }

    [Fact]
    public void TgaOpacityIsTimesTheImagesOwnAlpha() {
        // With Opacity 128, the opaque bottom-left pixel blends at 128 and the alpha-128 top-right
        // pixel at 64. The top-left pixel has alpha 0 and leaves the 200 background alone.
        var tga = new MSimplTGA { Filename = WriteTga(32, false), Opacity = 128 };
        byte[] frame = Frame(2, 2, 200);
        Apply(tga, frame, 2, 2);
        Assert.Equal(new byte[] { Blend(10, 200, 128), Blend(20, 200, 128), Blend(30, 200, 128) }, Pixel(frame, 2, 0, 0));
        Assert.Equal(new byte[] { 200, 200, 200 }, Pixel(frame, 2, 0, 1));
        Assert.Equal(new byte[] { Blend(100, 200, 64), Blend(110, 200, 64), Blend(120, 200, 64) }, Pixel(frame, 2, 1, 1));
    }

    [Fact]
    public void TgaRowsAreReadInEitherOrder() {
        byte[] bottomUp = Frame(2, 2, 0), topDown = Frame(2, 2, 0);
        Apply(new MSimplTGA { Filename = WriteTga(24, false) }, bottomUp, 2, 2);
        Apply(new MSimplTGA { Filename = WriteTga(24, true) }, topDown, 2, 2);
        Assert.Equal(bottomUp, topDown);
        // The 24-bit file drops alpha, so the top-left pixel, which is transparent in the 32-bit
        // file, is drawn opaque at (0, 1).
        Assert.Equal(new byte[] { Blend(70, 0, 255), Blend(80, 0, 255), Blend(90, 0, 255) }, Pixel(topDown, 2, 0, 1));
    }

    [Fact]
    public void TgaThatCantBeReadKeepsTheNameAndImageBefore() {
        string good = WriteTga(24, false), compressed = Path.Combine(Path.GetTempPath(), "rle.tga");
        // Image type 10 is run-length-encoded true colour, with one packet that repeats a single
        // pixel.
        File.WriteAllBytes(compressed, new byte[] { 0, 0, 10, 0, 0, 0, 0, 0, 0, 0, 0, 0, 1, 0, 1, 0, 24, 0, 0x80, 1, 2, 3 });
        var tga = new MSimplTGA { Filename = good };
        // Neither the missing file nor the compressed one replaces the good image. Applying to a
        // 1x1 frame then shows the good file's bottom-left pixel.
        tga.Filename = Path.Combine(Path.GetTempPath(), "missing.tga");
        tga.Filename = compressed;
        Assert.Equal(good, tga.Filename);
        byte[] frame = Frame(1, 1, 0);
        Apply(tga, frame, 1, 1);
        Assert.Equal(new byte[] { Blend(10, 0, 255), Blend(20, 0, 255), Blend(30, 0, 255) }, frame);
    }

    // The bounds of the pixels that differ from value, as x from the left and y up from the bottom.
    static Rectangle Changed(byte[] frame, int width, int height, byte value) {
        // When nothing differs, left and bottom stay at width and height, and right and top stay
        // at -1, so the rectangle comes out with negative size.
        int left = width, right = -1, bottom = height, top = -1;
        for (int i = 0; i < frame.Length; i++) {
            if (frame[i] == value) continue;
            // Dividing the byte index by 3 gives the pixel number. Its remainder by width is the
            // column, and its quotient is the row counted from the bottom.
            int x = i / 3 % width, y = i / 3 / width;
            left = Math.Min(left, x); right = Math.Max(right, x);
            bottom = Math.Min(bottom, y); top = Math.Max(top, y);
        }
        return Rectangle.FromLTRB(left, bottom, right + 1, top + 1);
    }

    [Fact]
    public void TextIsDrawnInItsColorAtXFromTheLeftAndYUpFromTheBottom() {
        var text = new MSimplText { Font = new Font("DejaVu Sans", 20), Text = "Hi", X = 10, Y = 5 };
        byte[] frame = Frame(100, 60, 255);
        Apply(text, frame, 100, 60);
        Rectangle drawn = Changed(frame, 100, 60, 255);
        // Rectangle's Y is the lowest row changed, its Bottom one past the highest.
        Assert.InRange(drawn.X, 10, 12);
        // The exact glyph extents depend on the font rasteriser, so only ranges are checked.
        Assert.InRange(drawn.Right, 25, 45);
        Assert.InRange(drawn.Y, 5, 8);
        Assert.InRange(drawn.Bottom, 18, 26);
        // At least one channel reaches 0, so the text is drawn at full strength somewhere and not
        // only as faint edges.
        Assert.Contains((byte)0, frame);

        // A new font is built for the next frame.
        text.Font = new Font("DejaVu Sans", 30);
        frame = Frame(100, 60, 255);
        Apply(text, frame, 100, 60);
        Rectangle larger = Changed(frame, 100, 60, 255);
        // The 30-point text must be between 1.25 and 2 times as tall as the 20-point text.
        Assert.InRange(larger.Height, drawn.Height * 5 / 4, drawn.Height * 2);

        // A taller frame gets a new bitmap, with room for the text higher up.
        text.Y = 50;
        frame = Frame(100, 120, 255);
        Apply(text, frame, 100, 120);
        // The rectangle matches exactly but moves up by 50 - 5 = 45 rows. The same rendering is
        // placed higher in the taller frame.
        Assert.Equal(new Rectangle(larger.X, larger.Y + 45, larger.Width, larger.Height), Changed(frame, 100, 120, 255));
    }

    [Fact]
    public void GridDrawsLinesAtMultiplesOfSpacingOnly() {
        byte[] frame = Frame(10, 9, 255);
        // On a 10 by 9 frame with Spacing 4, columns 0, 4, 8 and rows 0, 4, 8 turn black. Only the
        // blue byte is checked.
        Apply(new MSimplGrid { Spacing = 4 }, frame, 10, 9);
        for (int y = 0; y < 9; y++) {
            for (int x = 0; x < 10; x++) {
                Assert.Equal(x % 4 == 0 || y % 4 == 0 ? 0 : 255, frame[(y * 10 + x) * 3]);
            }
        }
        frame = Frame(10, 9, 255);
        // Spacing 0 must draw nothing at all and leave the frame unchanged.
        Apply(new MSimplGrid { Spacing = 0 }, frame, 10, 9);
        Assert.Equal(Frame(10, 9, 255), frame);
    }

    [Fact]
    public void AxeDrawsAnAxisWhereZeroFallsWithStepsTicks() {
        // x runs 1..3, so only the x axis (y = 0, half way up) is in view.
        var axe = new MSimplAxe { Steps = 3, XMin = 1, XMax = 3, YMin = -1, YMax = 1 };
        byte[] frame = Frame(21, 21, 255);
        Apply(axe, frame, 21, 21);
        // Zero on y falls on row 10, the middle of 21 rows. The x axis fills that row, and the
        // ticks extend it two rows each way, to rows 8 through 12. Zero on x is outside 1 to 3, so
        // no vertical axis is drawn.
        Assert.Equal(Rectangle.FromLTRB(0, 8, 21, 13), Changed(frame, 21, 21, 255));
        for (int x = 0; x < 21; x++) Assert.Equal(0, frame[(10 * 21 + x) * 3]);
        // Steps = 3 gives three ticks, at columns 5, 10 and 15.
        Assert.Equal(new[] { 5, 10, 15 }, Enumerable.Range(0, 21).Where(x => frame[(12 * 21 + x) * 3] == 0));

        // Now y also runs 1 to 3, so neither axis is in view and the frame must stay white.
        axe.YMin = 1;
        axe.YMax = 3;
        frame = Frame(21, 21, 255);
        Apply(axe, frame, 21, 21);
        Assert.Equal(Frame(21, 21, 255), frame);
    }

    [Fact]
    public void CannyFindsASharpEdgeAsAThinWhiteLine() {
        byte[] frame = new byte[20 * 20 * 3];
        // Columns 0 to 9 are black and columns 10 to 19 are 200, giving a vertical edge between
        // columns 9 and 10.
        for (int i = 0; i < frame.Length; i++) frame[i] = (byte)(i / 3 % 20 < 10 ? 0 : 200);
        Apply(new MSimplCanny(), frame, 20, 20);
        for (int y = 0; y < 20; y++) {
            int[] white = Enumerable.Range(0, 20).Where(x => frame[(y * 20 + x) * 3] == 255).ToArray();
            // Each row must have exactly one white pixel, next to the edge, so the edge comes out
            // one pixel thick.
            Assert.Single(white);
            Assert.InRange(white[0], 9, 10);
        }
        Assert.All(frame, b => Assert.True(b == 0 || b == 255));

        // A uniform frame has no gradient, so the output is all black.
        frame = Frame(20, 20, 90);
        Apply(new MSimplCanny(), frame, 20, 20);
        Assert.Equal(new byte[20 * 20 * 3], frame);
    }
}
