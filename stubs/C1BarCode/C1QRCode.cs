// Stand-in for ComponentOne's C1.Win.C1BarCode.C1QRCode, which is not served here: a QR code of Text
// in ForeColor on BackColor, each module SymbolSize pixels wide, made by the QRCoder package. Only the
// members that 005 talvaTix (viewMAXScreen/SharedFunctions.vb) calls are here.
using System;
using System.Drawing;
using System.Windows.Forms;
using QRCoder;

namespace C1.Win.C1BarCode
{
    public enum Encoding { Automatic = 0 }
    public enum ErrorCorrectionLevel { Low = 0 }

    public class C1QRCode : System.ComponentModel.Component
    {
        public Encoding Encoding { get; set; }
        public Color ForeColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.White;
        public ErrorCorrectionLevel ErrorCorrectionLevel { get; set; }
        public PictureBoxSizeMode SizeMode { get; set; }
        public int SymbolSize { get; set; } = 3;
        public string Text { get; set; } = "";

        // The error of the last encoding of Text, or null when it encoded.
        public Exception EncodingException
        {
            get
            {
                try { Encode().Dispose(); return null; }
                catch (Exception ex) { return ex; }
            }
        }

        // A new bitmap of the symbol with its quiet zone.
        public Image Image
        {
            get
            {
                using (QRCodeData data = Encode())
                using (QRCode code = new QRCode(data))
                    return code.GetGraphic(SymbolSize, ForeColor, BackColor, true);
            }
        }

        private QRCodeData Encode()
        {
            using (QRCodeGenerator generator = new QRCodeGenerator())
                return generator.CreateQrCode(Text ?? "", QRCodeGenerator.ECCLevel.L);
        }
    }
}
