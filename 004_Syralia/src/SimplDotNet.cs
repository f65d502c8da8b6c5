/*
 * Wraps native image filter structures that live in unmanaged memory. Module reads and writes
 * their fields at fixed byte offsets, and its Process routines rewrite a caller's 24-bit pixel
 * buffer in place, three bytes per pixel with blue first and red last. The Syralia classes keep a
 * pointer to one such structure in m_pSimplFilter and turn each property set into a call that
 * pushes the value to native memory; some also keep a managed copy that the getter returns.
 * Strings go through a temporary ANSI HGlobal buffer that a Module setter copies into a fixed
 * array in the structure before the buffer is freed. Every filter keeps a four-byte color at
 * offsets 8 to 11, in the order red, green, blue, alpha.
 */
using Syralia;

internal unsafe partial class Module {
    /// <summary>
    /// Every import takes raw pointers and primitive values, so nothing is marshaled or copied:
    /// callers pass NUL-terminated ANSI text and memory they own. C runtime exports use Cdecl and
    /// Win32 exports use StdCall. SuppressUnmanagedCodeSecurity skips the per-call security stack
    /// walk.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int strcmp(sbyte* p0, sbyte* p1);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern void exit(int p0);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern void* malloc(uint p0);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern void free(void* p0);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern void* calloc(uint p0, uint p1);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int fclose(_iobuf* p0);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern _iobuf* fopen(sbyte* p0, sbyte* p1);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int system(sbyte* p0);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int fseek(_iobuf* p0, int p1, int p2);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int ftell(_iobuf* p0);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", EntryPoint = "??2@YAPAXI@Z", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern void* @new(uint p0);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", EntryPoint = "??3@YAXPAX@Z", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern void delete(void* p0);
    [System.Runtime.InteropServices.DllImport("kernel32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int QueryPerformanceFrequency(_LARGE_INTEGER* p0);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int DeleteDC(HDC__* p0);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int DeleteObject(void* p0);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int SetBkMode(HDC__* p0, int p1);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern HFONT__* CreateFontA(int p0, int p1, int p2, int p3, int p4, uint p5, uint p6, uint p7, uint p8, uint p9, uint p10, uint p11, uint p12, sbyte* p13);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern void* SelectObject(HDC__* p0, void* p1);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern HBITMAP__* CreateDIBSection(HDC__* p0, tagBITMAPINFO* p1, uint p2, void** p3, void* p4, uint p5);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern HDC__* CreateCompatibleDC(HDC__* p0);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int SetDIBits(HDC__* p0, HBITMAP__* p1, uint p2, uint p3, void* p4, tagBITMAPINFO* p5, uint p6);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int LineTo(HDC__* p0, int p1, int p2);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int MoveToEx(HDC__* p0, int p1, int p2, tagPOINT* p3);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int GetDIBits(HDC__* p0, HBITMAP__* p1, uint p2, uint p3, void* p4, tagBITMAPINFO* p5, uint p6);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int TextOutA(HDC__* p0, int p1, int p2, sbyte* p3, int p4);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern uint strlen(sbyte* p0);
    [System.Runtime.InteropServices.DllImport("GDI32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern uint SetTextColor(HDC__* p0, uint p1);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int memcmp(void* p0, void* p1, uint p2);
    [System.Runtime.InteropServices.DllImport("msvcrt.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern uint fread(void* p0, uint p1, uint p2, _iobuf* p3);
    [System.Runtime.InteropServices.DllImport("USER32.dll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall, CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, PreserveSig = true, SetLastError = false)]
    [System.Security.SuppressUnmanagedCodeSecurity]
    public static extern int MessageBoxA(HWND__* p0, sbyte* p1, sbyte* p2, uint p3);
    /// <summary>
    /// Advances the shared static seed with multiplier*(seed mod quotient) -
    /// remainder*(seed / quotient), which has the form of Schrage's method for a multiplicative
    /// congruential step. It returns seed/modulus, so the result depends on the call history since
    /// the last srand32.
    /// </summary>
    public static double drand32() {
        int next;
        next = Module.seed % Module.quotient * Module.multiplier - Module.seed / Module.quotient * Module.remainder;
        // A zero or negative result is wrapped by adding modulus. For example, a next of -5 leaves
        // the seed at modulus - 5, and a next of exactly 0 sets the seed to modulus, which makes
        // this call return 1.0.
        if (next > 0) {
            Module.seed = next;
        } else {
            Module.seed = Module.modulus + next;
        }
        return (double)Module.seed / Module.modulus;
    }
    /// <summary>
    /// Sets the seed with no range check. With k = 0, the next drand32 computes next = 0, stores
    /// modulus and returns 1.0.
    /// </summary>
    public static void srand32(int k) {
        Module.seed = k;
    }
    /// <summary>
    /// Stores the four bounds as consecutive doubles at offsets 48, 56, 64 and 72. MSimplAxe calls
    /// this with all four of its managed values whenever any one of them changes.
    /// </summary>
    public static void SimplAxe_SetRange(SimplAxe* axe, double xmin, double xmax, double ymin, double ymax) {
        *(double*)((nint)axe + 48) = xmin;
        *(double*)((nint)axe + 56) = xmax;
        *(double*)((nint)axe + 64) = ymin;
        *(double*)((nint)axe + 72) = ymax;
    }
    /// <summary>
    /// The first argument is passed as the y of Math.Atan2. atan2f(a, b) therefore returns the same
    /// value as atan2(a, b), whatever the parameter names suggest.
    /// </summary>
    public static float atan2f(float _X, float _Y) {
        return (float)System.Math.Atan2(_X, _Y);
    }
    public static float fabsf(float _X) {
        return System.Math.Abs(_X);
    }
    public static float atan2(float _Y, float _X) {
        return (float)System.Math.Atan2(_Y, _X);
    }
    public static float fabs(float _X) {
        return System.Math.Abs(_X);
    }
    /// <summary>
    /// Euclidean length: the sum of squares is formed in float and the square root is taken in
    /// double. For example, (3, 4) gives 5.
    /// </summary>
    public static float norm(float x, float y) {
        return (float)System.Math.Sqrt(x * x + y * y);
    }
    /// <summary>
    /// Unnormalized Gaussian exp(-x²/(2σ²)). A sigma of zero returns 0 instead of dividing by zero.
    /// For example, x = 1 and σ = 1 give e^-0.5 ≈ 0.6065.
    /// </summary>
    public static float gauss(float x, float sigma) {
        if (sigma == 0.0f) return 0.0f;
        return (float)System.Math.Exp(-(x * x) / (sigma * sigma * 2.0f));
    }
    /// <summary>
    /// Samples the same Gaussian at x - 0.5, x and x + 0.5, averages the three values and divides
    /// by σ² × 6.283184.
    /// </summary>
    public static float meanGauss(float x, float sigma) {
        float below;
        float above;
        float center;
        float xAbove;

        if (sigma == 0.0f) {
            center = 0.0f;
        } else {
            center = (float)System.Math.Exp(-(x * x) / (sigma * sigma * 2.0f));
        }
        xAbove = x + 0.5f;
        if (sigma == 0.0f) {
            above = 0.0f;
        } else {
            above = (float)System.Math.Exp(-(xAbove * xAbove) / (sigma * sigma * 2.0f));
        }
        below = x - 0.5f;
        if (sigma == 0.0f) {
            below = 0.0f;
        } else {
            below = (float)System.Math.Exp(-(below * below) / (sigma * sigma * 2.0f));
        }
        // With sigma zero, every sample is 0 and the final division is 0/0, so the result is NaN
        // rather than the 0 that gauss returns. Example: for x = 0 and σ = 1, the samples are
        // 0.8825, 1 and 0.8825, the mean is 0.9217, and the result is about 0.1467.
        return (float)((float)((below + center + above) * 0.3333333333333333) / ((double)sigma * sigma * 6.283184));
    }
    /// <summary>
    /// Derivative of gauss with respect to x: -x/σ² × exp(-x²/(2σ²)). For example, x = 1 and σ = 1
    /// give about -0.6065.
    /// </summary>
    public static float dGauss(float x, float sigma) {
        float gaussian;
        if (sigma == 0.0f) {
            gaussian = 0.0f;
        } else {
            gaussian = (float)System.Math.Exp(-(x * x) / (sigma * sigma * 2.0f));
        }
        // When sigma is zero, gaussian is 0 and 0/0 makes the result NaN.
        return -(gaussian / (sigma * sigma) * x);
    }
    /// <summary>
    /// Offset 40 is the same int that MSimplGrid.Spacing reads and writes directly.
    /// </summary>
    public static void SimplGrid_SetSpacing(SimplGrid* grid, int iValue) {
        *(int*)((nint)grid + 40) = iValue;
    }
    public static int SimplGrid_GetSpacing(SimplGrid* grid) {
        return *(int*)((nint)grid + 40);
    }
    /// <summary>
    /// Writes the same offset-40 int that MSimplAxe.SetSteps writes inline.
    /// </summary>
    public static void SimplAxe_SetSteps(SimplAxe* axe, int Steps) {
        *(int*)((nint)axe + 40) = Steps;
    }
    /// <summary>
    /// Calls SimplFilter_Destruct on the filter and then frees the memory with delete only when
    /// bit 0 of flags is set. The pointer is returned either way, so after a freeing call it must
    /// not be dereferenced.
    /// </summary>
    public static void* SimplFilter_Destroy(SimplFilter* filter, uint flags) {
        SimplFilter_Destruct(filter);
        if ((flags & 1U) != 0) { delete(filter); }
        return filter;
    }
    /// <summary>
    /// Zeroes the two 64-bit fields at offsets 0 and 8 and stores the performance counter frequency
    /// at offset 16. The return value of QueryPerformanceFrequency is not checked.
    /// </summary>
    public static cTimer* cTimer_Construct(cTimer* timer) {
        *(long*)timer = 0L;
        *(long*)((nint)timer + 8) = 0L;
        QueryPerformanceFrequency((_LARGE_INTEGER*)((nint)timer + 16));
        return timer;
    }
    /// <summary>
    /// Copies four bytes from pColor in order, so pColor must point to at least four readable bytes
    /// laid out as red, green, blue, alpha.
    /// </summary>
    public static void SimplFilter_SetColor(SimplFilter* filter, byte* pColor) {
        *(byte*)((nint)filter + 8) = *pColor;
        *(byte*)((nint)filter + 9) = *(byte*)((nint)pColor + 1);
        *(byte*)((nint)filter + 10) = *(byte*)((nint)pColor + 2);
        *(byte*)((nint)filter + 11) = *(byte*)((nint)pColor + 3);
    }
    /// <summary>
    /// Each component is cut to its low 8 bits. For example, red = 300 is stored as 44 and -1 is
    /// stored as 255.
    /// </summary>
    public static void SimplFilter_SetColor(SimplFilter* filter, int red, int green, int blue, int alpha) {
        *((sbyte*)filter + 8) = (sbyte)red;
        *((sbyte*)filter + 9) = (sbyte)green;
        *((sbyte*)filter + 10) = (sbyte)blue;
        *((sbyte*)filter + 11) = (sbyte)alpha;
    }
    /// <summary>
    /// Copies the filter's bitmap into pBuffer only when the byte at offset 488 is nonzero;
    /// otherwise it returns -1 and leaves the buffer untouched.
    /// </summary>
    public static int SimplGDILine_Process(SimplGDILine* gdiLine, byte* pBuffer, int Width, int Height) {
        if (*(byte*)((nint)gdiLine + 488) == 0) return -1;
        // Reads Height scan lines from the bitmap handle at offset 436 through the device context
        // at offset 440, using the bitmap info at offset 444. Usage 0 is DIB_RGB_COLORS. GetDIBits
        // returns the number of lines copied, or 0 on failure.
        return GetDIBits(*(HDC__**)((nint)gdiLine + 440), *(HBITMAP__**)((nint)gdiLine + 436), 0, (uint)Height, pBuffer, (tagBITMAPINFO*)((nint)gdiLine + 444), 0);
    }
    /// <summary>
    /// Walks Width × Height pixels as one contiguous run, advancing 3 bytes per pixel with no row
    /// padding. The buffer must therefore hold exactly Width*3 bytes per row, and each pixel is
    /// overwritten with one gray value. Always returns 0.
    /// </summary>
    public static int SimplGrayscale_Process(SimplGrayscale* grayscale, byte* pBuffer, int Width, int Height) {
        byte gray;
        uint rows, columns;
        if (0 < Height) {
            rows = (uint)Height;
            do {
                if (0 < Width) {
                    columns = (uint)Width;
                    do {
                        // Weights byte 0 as blue (0.114), byte 1 as green (0.587) and byte 2 as
                        // red (0.299), then truncates toward zero. For example, B=0, G=0, R=255
                        // gives 76.245, which is stored as 76.
                        gray = (byte)((int)(*pBuffer * 0.114 + *(pBuffer + 2) * 0.299 + *(pBuffer + 1) * 0.587) & 0xFF);
                        *(pBuffer + 2) = gray;
                        *(pBuffer + 1) = gray;
                        *pBuffer = gray;
                        pBuffer += 3;
                        columns--;
                    } while (columns > 0);
                }
                rows--;
            } while (rows > 0);
        }
        return 0;
    }
    /// <summary>
    /// Blends the stored color into every pixel the line covers, walking columns from the smaller
    /// to the larger endpoint x. At each column it walks steps 0 through span to produce rows, so
    /// it can cover several rows per column. Rows are addressed as Width*3 bytes with no padding.
    /// Always returns 0.
    /// </summary>
    public static int SimplLine_Process(SimplLine* line, byte* pBuffer, int Width, int Height) {
        int right, left;
        double span;
        double slope;
        double offset;
        int step, row, index;

        int x2 = *(int*)((nint)line + 48);
        int y1;
        int x1 = *(int*)((nint)line + 40);
        // A vertical line gets slope 0, starts at its smaller y, and span becomes the row count
        // minus one. For example, (5,2)-(5,6) and (5,6)-(5,2) both give span 4 and offset 2, so
        // rows 2 through 6 of column 5 are blended. Otherwise span is the size of the slope.
        if (x2 == x1) {
            slope = 0.0;
            y1 = System.Math.Min(*(int*)((nint)line + 44), *(int*)((nint)line + 52));
            span = System.Math.Abs((double)(*(int*)((nint)line + 52) - *(int*)((nint)line + 44)));
        } else {
            y1 = *(int*)((nint)line + 44);
            slope = (*(int*)((nint)line + 52) - y1) / (double)(x2 - x1);
            span = System.Math.Abs(slope);
        }

        // Offset is the y-intercept y1 - x1*slope. For a vertical line the slope is 0, so the
        // offset is simply y1.
        offset = y1 - x1 * slope;

        // Orders the two x endpoints and clamps both to 0..Width. Width itself stays reachable,
        // and the inner bounds check stops it before any write.
        if (x1 > x2) {
            left = x2;
            right = x1;
        } else {
            left = x1;
            right = x2;
        }
        if (left < 0) { left = 0; }
        if (left > Width) { left = Width; }
        if (right < 0) { right = 0; }
        if (right > Width) { right = Width; }
        int column = left;
        if (left <= right) {
            do {
                step = 0;
                if (0.0 <= span) {
                    do {
                        {
                            // Slope 0 covers both vertical and horizontal lines. A horizontal line
                            // has span 0, so only step 0 runs and the row is y1.
                            if (slope == 0.0) {
                                    row = (int)(step + offset);
                            } else if (span == 0.0) {
                                row = (int)(column * slope + offset);
                            } else {
                                row = (int)(((step / span) + column) * slope + offset);
                            }
                            // Leaves only the current column's step loop. The outer loop still
                            // moves on to the next column.
                            if (row < 0 || row >= Height || column >= Width) {
                                break;
                            }
                            // Byte index of the pixel at (column, row). For example, Width 10, row
                            // 2 and column 3 give (2*10+3)*3 = 69.
                            index = (row * Width + column) * 3;
                            int pixelBlue;
                            int red = *((byte*)line + 8);
                            int green = *((byte*)line + 9);
                            int alpha = *((byte*)line + 11);
                            // Each channel becomes ((color - pixel)*alpha + pixel*256) >> 8. For
                            // example, alpha 128, color 200 and pixel 100 give 38400 >> 8 = 150.
                            // Alpha 255 with color 200 over pixel 0 gives 199, and alpha 0 leaves
                            // the pixel unchanged.
                            pixelBlue = *(pBuffer + index);
                            *(pBuffer + index) = (byte)(((*((byte*)line + 10) - pixelBlue) * alpha + pixelBlue * 256) >> 8);
                            int pixelGreen = *(pBuffer + index + 1);
                            *(pBuffer + index + 1) = (byte)(((green - pixelGreen) * alpha + pixelGreen * 256) >> 8);
                            int pixelRed = *(pBuffer + index + 2);
                            *(pBuffer + index + 2) = (byte)(((red - pixelRed) * alpha + pixelRed * 256) >> 8);
                            step++;
                        }
                    } while (step <= span);
                }
                // For a sloped line, each column covers the rows from its own y to the next
                // column's y, and the column of the right endpoint only its own y.
                if (slope != 0.0) {
                    span = column + 1 < System.Math.Max(x1, x2) ? System.Math.Abs(slope) : 0.0;
                }
                column++;
            } while (column <= right);
        }
        return 0;
    }
    /// <summary>
    /// Stores the endpoints as ints at offsets 40, 44, 48 and 52, which SimplLine_Process reads
    /// back.
    /// </summary>
    public static void SimplLine_SetPos(SimplLine* line, int x1, int y1, int x2, int y2) {
        *((int*)((nint)line + 40)) = x1;
        *((int*)((nint)line + 44)) = y1;
        *((int*)((nint)line + 48)) = x2;
        *((int*)((nint)line + 52)) = y2;
    }
    /// <summary>
    /// Builds a GDI font from the height at offset 424 (set by SetFontSize), weight 400 (normal)
    /// and the face name at offset 296 (set by SetFontName). It keeps the handle at offset 488 and
    /// selects the font into the device context at offset 440. It then clears the flag at offset
    /// 493 that the two setters raise.
    /// </summary>
    public static void SimplText_CreateFont(SimplText* text) {
        HFONT__* font = CreateFontA(*(int*)((nint)text + 424), 0, 0, 0, 400, 0, 0, 0, 0, 0, 0, 4, 32, (sbyte*)((nint)text + 296));
        *(HFONT__**)((nint)text + 488) = font;
        SelectObject(*(HDC__**)((nint)text + 440), font);
        *((byte*)text + 493) = 0;
    }
    /// <summary>
    /// Sets the text color and draws szString, whose length comes from strlen, so it must be
    /// NUL-terminated.
    /// </summary>
    public static void SimplText_DrawText(SimplText* text, int xPos, int yPos, sbyte* szString) {
        // Packs the color bytes into a Win32 COLORREF, blue<<16 | green<<8 | red. For example, red
        // 255, green 0 and blue 0 give 0x0000FF.
        SetTextColor(*(HDC__**)((nint)text + 440), ((uint)(*((byte*)text + 10)) << 8 | *((byte*)text + 9)) << 8 | *((byte*)text + 8));
        uint strLen = strlen(szString);
        // The y argument is the int at offset 452 minus the font size minus yPos, so a larger yPos
        // moves the text up. For example, 100 - 12 - 10 places the text at y 78.
        TextOutA(*(HDC__**)((nint)text + 440), xPos, *(int*)((nint)text + 452) - *(int*)((nint)text + 424) - yPos, szString, (int)strLen);
    }
    /// <summary>
    /// Performs the same bitmap readback as the end of SimplText_Process, but without drawing
    /// first.
    /// </summary>
    public static int SimplText_GetBits(SimplText* text, byte* pBuffer, int Width, int Height) {
        return GetDIBits(*(HDC__**)((nint)text + 440), *(HBITMAP__**)((nint)text + 436), 0, (uint)Height, pBuffer, (tagBITMAPINFO*)((nint)text + 444), 0);
    }
    /// <summary>
    /// Order matters. SimplText_Init runs first with the caller's buffer, then the stored text is
    /// drawn into the device context, and only then is the bitmap read back into pBuffer, so the
    /// returned pixels include the text.
    /// </summary>
    public static int SimplText_Process(SimplText* text, byte* pBuffer, int Width, int Height) {
        SimplText_Init(text, pBuffer, Width, Height);

        int xPosition = *(int*)((nint)text + 428);
        int yPosition = *(int*)((nint)text + 432);

        // The position comes from offsets 428 and 432 (set by SetX and SetY), and the string comes
        // from the 256-byte array at offset 40 (set by SetText).
        SimplText_DrawText(text, xPosition, yPosition, (sbyte*)((nint)text + 40));

        return GetDIBits(*(HDC__**)((nint)text + 440), *(HBITMAP__**)((nint)text + 436), 0, (uint)Height, pBuffer, (tagBITMAPINFO*)((nint)text + 444), 0);
    }
    /// <summary>
    /// Copies at most 127 characters plus a terminator into the 128-byte array at offset 296. For a
    /// 200-character name, bytes 0 through 126 are copied and byte 127 becomes 0. The font is not
    /// rebuilt here; only the flag at offset 493 is set.
    /// </summary>
    public static void SimplText_SetFontName(SimplText* text, sbyte* szFontName) {
        sbyte* pData = szFontName;
        sbyte char1;
        sbyte* dst = (sbyte*)((byte*)text + 296);
        do {
            char1 = *pData;
            // Forces the terminator at index 127, so a name that is too long is truncated instead
            // of running past the array.
            if (pData - szFontName >= 127) { char1 = 0; }
            *(dst + (pData - szFontName)) = char1;
            pData++;
        } while (char1 != 0);
        *((byte*)text + 493) = 1;
    }
    /// <summary>
    /// Int index 106 is byte offset 424, the height that CreateFont uses and that DrawText
    /// subtracts when placing text.
    /// </summary>
    public static void SimplText_SetFontSize(SimplText* text, int iFontSize) {
        *((int*)text + 106) = iFontSize;
        *((byte*)text + 493) = 1;
    }
    /// <summary>
    /// Int index 107 is byte offset 428, the x that SimplText_Process draws at.
    /// </summary>
    public static void SimplText_SetX(SimplText* text, int iX) {
        *((int*)text + 107) = iX;
    }
    public static int SimplText_GetX(SimplText* text) {
        return *((int*)text + 107);
    }
    /// <summary>
    /// Int index 108 is byte offset 432, the y that SimplText_Process draws at.
    /// </summary>
    public static void SimplText_SetY(SimplText* text, int iY) {
        *((int*)text + 108) = iY;
    }
    public static int SimplText_GetY(SimplText* text) {
        return *((int*)text + 108);
    }
    /// <summary>
    /// Copies at most 255 characters plus a terminator into the 256-byte array at offset 40. Index
    /// 255 is always written as 0 when the input is longer.
    /// </summary>
    public static void SimplText_SetText(SimplText* text, sbyte* szText) {
        sbyte* pData = szText;
        sbyte char1;
        sbyte* dest = (sbyte*)((byte*)text + 40);
        do {
            char1 = *pData;
            if (pData - szText >= 255) { char1 = 0; }
            *(dest + (pData - szText)) = char1;
            pData++;
        } while (char1 != 0);
    }
    /// <summary>
    /// Copies the stored text, terminator included, with no length limit. szOutText must hold up to
    /// 256 bytes when the text was stored through SetText.
    /// </summary>
    public static void SimplText_GetText(SimplText* text, sbyte* szOutText) {
        sbyte* pData;
        sbyte char1;
        sbyte* src = (sbyte*)((byte*)text + 40);
        pData = src;
        // distance runs from the source array to the output buffer, so adding it to each source
        // address yields the matching output byte.
        long distance = (byte*)szOutText - (byte*)src;
        do {
            char1 = *pData;
            *(pData + distance) = char1;
            pData++;
        } while (char1 != 0);
    }
    /// <summary>
    /// Zeroes only the first int and returns the same pointer.
    /// </summary>
    public static SimplImage* SimplImage_Construct(SimplImage* image) {
        *((int*)image) = 0;
        return image;
    }
    public static void SimplImage_Destruct(SimplImage* image) {
    }
    /// <summary>
    /// Int index 20 is byte offset 80. The opacity is stored as given, with no clamping to any
    /// range.
    /// </summary>
    public static void SimplTGA_SetOpacity(SimplTGA* tga, int Opacity) {
        *((int*)tga + 20) = Opacity;
    }
    /// <summary>
    /// Double indexes 8 and 9 are byte offsets 64 and 72. Both coordinates are always written
    /// together.
    /// </summary>
    public static void SimplTGA_SetPosition(SimplTGA* tga, double dx, double dy) {
        *((double*)tga + 8) = dx;
        *((double*)tga + 9) = dy;
    }
}

namespace Syralia {
    /// <summary>
    /// Base class for the managed filter wrappers. Derived classes cast m_pSimplFilter to their own
    /// native structure type and call Module with it. The constructor sets the managed color copies
    /// (black, alpha 255) and allocates the native structure with that color at bytes 8 to 11; the
    /// Color getters return the managed copies. Apply runs the derived class's Process on a frame.
    /// </summary>
    public class MSimplFilter {
        protected unsafe SimplFilter* m_pSimplFilter;
        int m_Red;
        int m_Green;
        int m_Blue;
        int m_Alpha;
        public unsafe MSimplFilter() {
            this.m_Blue = 0;
            this.m_Green = 0;
            this.m_Red = 0;
            this.m_Alpha = 255;
            this.m_pSimplFilter = Module.SimplFilter_Create(this.m_Red, this.m_Green, this.m_Blue, this.m_Alpha);
        }
        unsafe ~MSimplFilter() { Module.free(Module.SimplFilter_Destroy(this.m_pSimplFilter, 0U)); }
        public unsafe int Apply(System.IntPtr pBuffer, int Width, int Height) { return this.Process((byte*)pBuffer, Width, Height); }
        protected virtual unsafe int Process(byte* pBuffer, int Width, int Height) { return 0; }
        public int ColorRed { get { return this.m_Red; } }
        public int ColorGreen { get { return this.m_Green; } }
        public int ColorBlue { get { return this.m_Blue; } }
        public int ColorAlpha { get { return this.m_Alpha; } }
    }

    public class MSimplCanny : MSimplFilter {
        protected override unsafe int Process(byte* pBuffer, int Width, int Height) { return Module.SimplCanny_Process((SimplFilter*)this.m_pSimplFilter, pBuffer, Width, Height); }
    }

    /// <summary>
    /// Each setter stores the managed copy and then pushes it to native memory. Changing one bound
    /// resends all four from the managed fields, so bounds not yet set go out as 0.
    /// </summary>
    public class MSimplAxe : MSimplFilter {
        int m_nSteps;
        double m_dXMin;
        double m_dXMax;
        double m_dYMin;
        double m_dYMax;

        public int Steps { get { return this.m_nSteps; } set { this.m_nSteps = value; this.SetSteps(); } }

        public double XMin { get { return this.m_dXMin; } set { this.m_dXMin = value; this.SetRange(); } }
        public double XMax { get { return this.m_dXMax; } set { this.m_dXMax = value; this.SetRange(); } }
        public double YMin { get { return this.m_dYMin; } set { this.m_dYMin = value; this.SetRange(); } }
        public double YMax { get { return this.m_dYMax; } set { this.m_dYMax = value; this.SetRange(); } }

        public unsafe void SetRange() { Module.SimplAxe_SetRange((SimplAxe*)this.m_pSimplFilter, this.m_dXMin, this.m_dXMax, this.m_dYMin, this.m_dYMax); }
        /// <summary>
        /// Writes the same offset-40 int as Module.SimplAxe_SetSteps.
        /// </summary>
        public unsafe void SetSteps() { *(int*)((nint)this.m_pSimplFilter + 40) = this.m_nSteps; }
        protected override unsafe int Process(byte* pBuffer, int Width, int Height) { return Module.SimplAxe_Process((SimplAxe*)this.m_pSimplFilter, pBuffer, Width, Height); }
    }

    internal class MSimplGDILine : MSimplFilter {
        public unsafe MSimplGDILine() { *(int*)this.m_pSimplFilter = 3; }
        protected override unsafe int Process(byte* pBuffer, int Width, int Height) { return Module.SimplGDILine_Process((SimplGDILine*)this.m_pSimplFilter, pBuffer, Width, Height); }
        public unsafe int Init(byte* pBuffer, int Width, int Height) { return Module.SimplGDILine_Init((SimplGDILine*)this.m_pSimplFilter, pBuffer, Width, Height); }
        public unsafe void DrawLine(int x1, int y1, int x2, int y2) { Module.SimplGDILine_DrawLine((SimplGDILine*)this.m_pSimplFilter, x1, y1, x2, y2); }
    }

    public class MSimplGrayscale : MSimplFilter {
        protected override unsafe int Process(byte* pBuffer, int Width, int Height) { return Module.SimplGrayscale_Process((SimplGrayscale*)this.m_pSimplFilter, pBuffer, Width, Height); }
    }

    public class MSimplGrid : MSimplFilter {
        /// <summary>
        /// Has no managed copy: both get and set touch native offset 40, so m_pSimplFilter must be
        /// valid even for a read.
        /// </summary>
        public unsafe int Spacing { get { return *(int*)((nint)this.m_pSimplFilter + 40); } set { *(int*)((nint)this.m_pSimplFilter + 40) = value; } }
        protected override unsafe int Process(byte* pBuffer, int Width, int Height) { return Module.SimplGrid_Process((SimplGrid*)this.m_pSimplFilter, pBuffer, Width, Height); }
    }

    /// <summary>
    /// The endpoints set here are the ones SimplLine_Process reads when it draws.
    /// </summary>
    internal class MSimplLine : MSimplFilter {
        public unsafe void SetPos(int x1, int y1, int x2, int y2) { Module.SimplLine_SetPos((SimplLine*)this.m_pSimplFilter, x1, y1, x2, y2); }
        protected override unsafe int Process(byte* pBuffer, int Width, int Height) { return Module.SimplLine_Process((SimplLine*)this.m_pSimplFilter, pBuffer, Width, Height); }
    }

    /// <summary>
    /// Font and Text are stored in native memory through Module. X and Y read and write the native
    /// ints directly, while only the Font object is also kept as a managed copy.
    /// </summary>
    public class MSimplText : MSimplFilter {
        System.Drawing.Font m_pFont;
        public unsafe MSimplText() { *(int*)this.m_pSimplFilter = 2; }
        protected override unsafe int Process(byte* pBuffer, int Width, int Height) { return Module.SimplText_Process((SimplText*)this.m_pSimplFilter, pBuffer, Width, Height); }
        public unsafe int Init(byte* pBuffer, int Width, int Height) { return Module.SimplText_Init((SimplText*)this.m_pSimplFilter, pBuffer, Width, Height); }
        public unsafe void DrawTextA(int xPos, int yPos, sbyte* szString) { Module.SimplText_DrawText((SimplText*)this.m_pSimplFilter, xPos, yPos, szString); }

        /// <summary>
        /// The face name is copied through a temporary ANSI buffer that is freed once SetFontName
        /// has copied it. value.Size is truncated to an int, so 10.5 becomes 10. The new font takes
        /// effect only after SimplText_CreateFont runs.
        /// </summary>
        public unsafe System.Drawing.Font Font { set { this.m_pFont = value; System.IntPtr name = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(value.Name); Module.SimplText_SetFontName((SimplText*)this.m_pSimplFilter, (sbyte*)name); Module.SimplText_SetFontSize((SimplText*)this.m_pSimplFilter, (int)value.Size); System.Runtime.InteropServices.Marshal.FreeHGlobal(name); } get { return this.m_pFont; } }
        /// <summary>
        /// Write-only. The text is stored truncated to 255 ANSI bytes, and the temporary buffer is
        /// freed afterwards.
        /// </summary>
        public unsafe string Text { set { System.IntPtr text = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(value); Module.SimplText_SetText((SimplText*)this.m_pSimplFilter, (sbyte*)text); System.Runtime.InteropServices.Marshal.FreeHGlobal(text); } }

        public unsafe int X { get { return Module.SimplText_GetX((SimplText*)this.m_pSimplFilter); } set { Module.SimplText_SetX((SimplText*)this.m_pSimplFilter, value); } }
        public unsafe int Y { get { return Module.SimplText_GetY((SimplText*)this.m_pSimplFilter); } set { Module.SimplText_SetY((SimplText*)this.m_pSimplFilter, value); } }
    }

    /// <summary>
    /// X, Y and Opacity keep managed copies that their getters return. Filename keeps its managed
    /// copy only when the native call accepts the name.
    /// </summary>
    public class MSimplTGA : MSimplFilter {
        string m_strFilename;
        double m_dX;
        double m_dY;
        int m_Opacity;
        /// <summary>
        /// A new TGA filter shows its image fully opaque.
        /// </summary>
        public unsafe MSimplTGA() { *(int*)this.m_pSimplFilter = 1; this.Opacity = 255; }
        protected override unsafe int Process(byte* pBuffer, int Width, int Height) { return Module.SimplTGA_Process((SimplTGA*)this.m_pSimplFilter, pBuffer, Width, Height); }

        /// <summary>
        /// The managed name is replaced only when SimplTGA_Load returns true; otherwise the getter
        /// keeps returning the previous name.
        /// </summary>
        public unsafe string Filename { get { return this.m_strFilename; } set { System.IntPtr name = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(value); if (Module.SimplTGA_Load((SimplTGA*)this.m_pSimplFilter, (sbyte*)name)) { this.m_strFilename = value; } System.Runtime.InteropServices.Marshal.FreeHGlobal(name); } }
        /// <summary>
        /// Each coordinate setter pushes both coordinates, pairing the new value with the current
        /// managed copy of the other.
        /// </summary>
        public unsafe double X { get { return this.m_dX; } set { this.m_dX = value; Module.SimplTGA_SetPosition((SimplTGA*)this.m_pSimplFilter, this.m_dX, this.m_dY); } }
        public unsafe double Y { get { return this.m_dY; } set { this.m_dY = value; Module.SimplTGA_SetPosition((SimplTGA*)this.m_pSimplFilter, this.m_dX, this.m_dY); } }
        /// <summary>
        /// The value is passed through without any range check.
        /// </summary>
        public unsafe int Opacity { get { return this.m_Opacity; } set { this.m_Opacity = value; Module.SimplTGA_SetOpacity((SimplTGA*)this.m_pSimplFilter, this.m_Opacity); } }
    }
}
