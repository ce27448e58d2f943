// Stand-in for WPF's image types (PresentationCore), which Mono lacks: a bitmap source holds the pixels of a GDI+ bitmap.
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

namespace System.Windows.Media
{
    public abstract class ImageSource { }
}

namespace System.Windows.Media.Imaging
{
    public sealed class BitmapSizeOptions
    {
        BitmapSizeOptions() { }
        public static BitmapSizeOptions FromEmptyOptions() => new BitmapSizeOptions();
    }

    /// <summary>Pixels in 32-bit BGRA, top row first.</summary>
    public abstract class BitmapSource : ImageSource
    {
        internal int[] pixels;
        public int PixelWidth { get; internal set; }
        public int PixelHeight { get; internal set; }
        public void CopyPixels(Array pixels, int stride, int offset)
        {
            var bytes = new byte[this.pixels.Length * 4];
            Buffer.BlockCopy(this.pixels, 0, bytes, 0, bytes.Length);
            for (int y = 0; y < PixelHeight; y++) Buffer.BlockCopy(bytes, y * PixelWidth * 4, pixels, offset + y * stride, PixelWidth * 4);
        }
    }
}

namespace System.Windows.Interop
{
    using System.Windows.Media.Imaging;

    public sealed class InteropBitmap : BitmapSource
    {
        internal InteropBitmap(Bitmap bitmap, Int32Rect rect)
        {
            var r = rect.IsEmpty ? new Rectangle(0, 0, bitmap.Width, bitmap.Height) : new Rectangle(rect.X, rect.Y, rect.Width, rect.Height);
            PixelWidth = r.Width; PixelHeight = r.Height; pixels = new int[r.Width * r.Height];
            var data = bitmap.LockBits(r, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
            try { for (int y = 0; y < r.Height; y++) Marshal.Copy(data.Scan0 + y * data.Stride, pixels, y * r.Width, r.Width); }
            finally { bitmap.UnlockBits(data); }
        }
    }

    public static class Imaging
    {
        /// <summary>Copies the pixels of the GDI bitmap; the handle stays the caller's.</summary>
        public static BitmapSource CreateBitmapSourceFromHBitmap(IntPtr bitmap, IntPtr palette, Int32Rect sourceRect, BitmapSizeOptions sizeOptions)
        {
            // palette and sizeOptions are ignored. WPF scales by sizeOptions, but
            // FromEmptyOptions, the only options this stub can make, keeps the source size in
            // both.
            using (var b = Image.FromHbitmap(bitmap)) return new InteropBitmap(b, sourceRect);
        }
    }
}
