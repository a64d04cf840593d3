/*
 * Holds a set of public byte arrays, each meant to carry encoded image data, and turns any one of
 * them into a System.Drawing.Image on request through StringImage. None of the fields has an
 * initializer, so each stays null until assigned, and StringImage then returns null rather than
 * throwing. Callers choose a field and pass it in. The class keeps no other state and caches
 * nothing, so every call decodes the bytes again.
 */
using System.Windows.Forms;

namespace XMLConverter
{// public class ImagingVariables
    public partial class ImagingVariables
    {
        /// <summary>
        /// Nothing in this class checks an array's length or content, so an empty or malformed
        /// array goes unnoticed until it is passed to StringImage and fails to decode there.
        /// </summary>
        public byte[] gif;
        public byte[] gifE;
        public byte[] gif1622;
        public byte[] gif2322;
        public byte[] gif1625;
        public byte[] gif776;
        public byte[] gif225;
        public byte[] gif179;
        public byte[] g145;
        public byte[] g179;
        public byte[] g255;
        public byte[] gEnd;
        public byte[] gifCut;
        public byte[] gifCut0;
        public byte[] gifCut1;
        public byte[] gifCopy;
        public byte[] gifCopy0;
        public byte[] gifCopy1;
        public byte[] gifPaste;
        public byte[] gifPaste0;
        public byte[] gifPaste1;
        public byte[] gifUndo;
        public byte[] gifUndo0;
        public byte[] gifUndo1;
        public byte[] gifFind;
        public byte[] gifFind0;
        public byte[] gifFind1;
        public byte[] gifReplace;
        public byte[] gifReplace0;
        public byte[] gifReplace1;
        public byte[] gifFont;
        public byte[] gifFont0;
        public byte[] gifFont1;
        public byte[] gif0;
        public byte[] gif1;
        public byte[] gif11;
        public byte[] gif10;
        public byte[] gif2;
        public byte[] gif20;
        public byte[] gif21;
        public byte[] gif3;
        public byte[] gif30;
        public byte[] gif31;
        public byte[] gif4;
        public byte[] gif40;
        public byte[] gif41;
        public byte[] SchGif;
        public byte[] SchGif0;
        public byte[] SchGif1;
        public byte[] SchGif2;
        public byte[] SchGif3;
        public byte[] SchGif4;
        public byte[] SchGif5;
        public byte[] SchGif6;
        public byte[] SchGif7;
        public byte[] SchGif8;
        public byte[] SchGif9;
        public byte[] SchGif10;
        public byte[] SchGif11;
        public byte[] SchGif12;
        public byte[] PrprtGif0;
        public byte[] PrprtGif1;
        public byte[] ReplGif;
        public byte[] TreeEdit;
        public byte[] TreeEdit1;
        public byte[] gifNewXML;
        public byte[] gifNewXML1;
        public byte[] gifNewXSD;
        public byte[] gifNewXSD1;
        public byte[] gifOpen;
        public byte[] gifOpen1;
        public byte[] gifSave;
        public byte[] gifSave1;
        public byte[] gifPrint;
        public byte[] gifPrint1;
        public byte[] gifAssignTo;
        public byte[] gifAssignTo1;
        public byte[] gifOpenTo;
        public byte[] gifOpenTo1;
        public byte[] gifAssignFrom;
        public byte[] gifAssignFrom1;
        public byte[] gifArwLeft;
        public byte[] gifArwRight;
        public byte[] gifSnowFlk;
        public byte[] gifFilter;
        public byte[] gifPreferences;
        public byte[] gifConvert;

        /// <summary>
        /// Turns one of the byte arrays above into an image; a field left null gives no image.
        /// </summary>
        public System.Drawing.Image StringImage(byte[] data)
        {
            // Image.FromStream decodes any format GDI+ recognises and throws ArgumentException
            // when the bytes are not a valid image, an empty array included. The MemoryStream is
            // deliberately left open, because GDI+ needs the stream for the whole life of the
            // returned Image. Closing it early would break later drawing or saving of that image.
            return data == null ? null : System.Drawing.Image.FromStream(new System.IO.MemoryStream(data));
        }
    }//public class ImagingVariables
}
