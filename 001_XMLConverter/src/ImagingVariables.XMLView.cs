using System.Drawing;
using System.IO;

namespace XMLConverter
{
    public partial class ImagingVariables
    {
        /// <summary>
        /// Turns one of the byte[] image fields into an Image. No art ships, so a field left null
        /// gives a blank 1x1 image, which every caller (PictureBox, Button, ImageList) accepts.
        /// </summary>
        public Image StringImage(byte[] bytes)
        {
            return bytes == null ? new Bitmap(1, 1) : Image.FromStream(new MemoryStream(bytes));
        }
    }
}
