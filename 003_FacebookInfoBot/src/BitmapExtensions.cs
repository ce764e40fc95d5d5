using System;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;

/// <summary>
/// Adds the following syntax
/// Bitmap.SaveJPG100(string filename)
/// Bitmap.SaveJPG100(Stream stream)
/// Bitmap.GetEncoder(ImageFormat imageFormat)
/// </summary>
public static class BitmapExtensions
{
    /// <summary>
    /// Saves an image as a jpeg image, at full quality
    /// </summary>
    /// <param name="filename">Path to which the image would be saved.</param>
    public static void SaveJPG100(this Bitmap bmp, string filename)
    {
        var encoderParameters = new EncoderParameters(1);
        encoderParameters.Param[0] = new EncoderParameter(Encoder.Quality, 100L);
        if (File.Exists(filename))
            File.Delete(filename);
        bmp.Save(filename, GetEncoder(ImageFormat.Jpeg), encoderParameters);
    }

    /// <summary>
    /// Saves an image as a jpeg image, at full quality
    /// </summary>
    /// <param name="stream">Stream to which the image would be saved.</param>
    public static void SaveJPG100(this Bitmap bmp, Stream stream)
    {
        var encoderParameters = new EncoderParameters(1);
        encoderParameters.Param[0] = new EncoderParameter(Encoder.Quality, 100L);
        bmp.Save(stream, GetEncoder(ImageFormat.Jpeg), encoderParameters);
    }

    /// <summary>
    /// Returns the image codec with the given format
    /// </summary>
    public static ImageCodecInfo GetEncoder(ImageFormat format)
    {
        var codecs = ImageCodecInfo.GetImageDecoders();
        foreach (var codec in codecs)
            if (codec.FormatID == format.Guid)
                return codec;
        return null;

    }
}
