using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;

namespace DaylightAnalysisResults.XMLSerialization
{
    /// <summary>Report images as stored bytes.</summary>
    public static class ImageExtensions
    {
        /// <summary>The image as JPEG bytes at the given quality (0 to 100).</summary>
        public static byte[] SaveJpeg(this Image image, long quality)
        {
            ImageCodecInfo jpeg = ImageCodecInfo.GetImageEncoders().First(c => c.FormatID == ImageFormat.Jpeg.Guid);
            using (EncoderParameters parameters = new EncoderParameters(1))
            using (MemoryStream ms = new MemoryStream())
            {
                parameters.Param[0] = new EncoderParameter(Encoder.Quality, quality);
                image.Save(ms, jpeg, parameters);
                return ms.ToArray();
            }
        }
    }
}
