/*
 * Renders a COM object that implements IViewObject, such as a browser control's ActiveX instance,
 * into a GDI+ Image by drawing it onto the image's device context.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

class NativeMethods
{
    /// <summary>
    /// Mirrors the Win32 RECT layout; only Right and Bottom are set, giving a rectangle from (0,0)
    /// to the image size.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    private struct RECT
    {
        public int Left;
        public int Top;
        public int Right;
        public int Bottom;
    }

    /// <summary>
    /// Draw is the first method of IViewObject, so declaring it alone keeps calls on the correct
    /// vtable slot.
    /// </summary>
    [ComImport(), Guid("0000010D-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    private interface IViewObject
    {
        void Draw([MarshalAs(UnmanagedType.U4)] uint dwAspect, int lindex, IntPtr pvAspect,
            [In] IntPtr ptd, IntPtr hdcTargetDev, IntPtr hdcDraw, [MarshalAs(UnmanagedType.Struct)] ref RECT
            lprcBounds, [In] IntPtr lprcWBounds, IntPtr pfnContinue, [MarshalAs(UnmanagedType.U4)] uint dwContinue);
    }

    public static void GetImage(object obj, Image destination, Color backgroundColor)
    {
        using (Graphics g = Graphics.FromImage(destination))
        {
            IntPtr hdc = IntPtr.Zero;
            RECT r = new RECT();
            r.Right = destination.Width;
            r.Bottom = destination.Height;
            // The background is filled first, so any area the object leaves unpainted shows this
            // color.
            g.Clear(backgroundColor);

            try
            {
                // While the HDC is held, the Graphics object must not be used for drawing; the
                // finally block releases the HDC even if Draw throws.
                hdc = g.GetHdc();

                IViewObject viewObject = obj as IViewObject;
                // Aspect 1 requests the content view and lindex -1 the whole object. If obj does
                // not implement IViewObject, the cast yields null and the call throws
                // NullReferenceException.
                viewObject.Draw(1, -1, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, hdc, ref r, IntPtr.Zero, IntPtr.Zero, 0);

            }

            finally
            {
                if (hdc != IntPtr.Zero) g.ReleaseHdc(hdc);
            }
        }
    }
}
