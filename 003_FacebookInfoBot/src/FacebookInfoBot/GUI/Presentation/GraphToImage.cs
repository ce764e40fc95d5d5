using System.IO;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace FacebookInfoBot.GUI.Presentation
{
    public static class GraphToImage
    {
        /// <summary>
        /// Gets or sets the DPI.
        /// </summary>
        /// <value>The DPI.</value>
        public static double DPI { get; set; }

        /// <summary>
        /// Renders the graph surface to a PNG file.
        /// </summary>
        /// <param name="surface">Surface.</param>
        /// <param name="path">Path.</param>
        internal static void ToPng(this TwitterGraphLayout surface, string path)
        {
            // The layout transform is taken off during rendering so the bitmap is drawn at the
            // unscaled size, then put back at the end.
            var transform = surface.LayoutTransform;
            surface.LayoutTransform = null;

            // Measure and Arrange at the actual size give the surface a fresh layout before it is
            // drawn.
            var size = new System.Windows.Size(surface.ActualWidth, surface.ActualHeight);
            surface.Measure(size);
            surface.Arrange(new System.Windows.Rect(size));

            // One pixel is added to each side so the fractional part of the size is not cut off;
            // for example, 300.6 by 200.2 becomes 301 by 201.
            var bmp = new RenderTargetBitmap(
              1 + (int)size.Width, 1 + (int)size.Height, DPI, DPI, PixelFormats.Pbgra32);

            bmp.Render(surface);

            // FileMode.Create overwrites any file already at the path. The transform is put back
            // even if saving throws.
            try
            {
                using (var f = new FileStream(path, FileMode.Create))
                {
                    var enc = new PngBitmapEncoder
                    {
                        Frames = { BitmapFrame.Create(bmp) }
                    };
                    enc.Save(f);
                }
            }
            finally
            {
                surface.LayoutTransform = transform;
            }
        }

        static GraphToImage()
        {
            // 96 DPI makes one device-independent unit equal one pixel; a higher value makes the
            // bitmap larger in pixels.
            DPI = 96; //Standard monitor DPI
        }
    }
}
