// Stand-in for MessagingToolkit.QRCode.Codec.QRCodeEncoder: encodes text as a QR code picture by
// handing it on to QRCoder (served), with the scale and error-correction level the caller sets.
using System.Drawing;
using QRCoder;

namespace MessagingToolkit.QRCode.Codec
{
    public enum ErrorCorrection
    {
        L,
        M,
        Q,
        H
    }

    public class QRCodeEncoder
    {
        public QRCodeEncoder()
        {
            QRCodeScale = 4;
            QRCodeErrorCorrect = ErrorCorrection.M;
        }

        /// <summary>Pixels per module.</summary>
        public int QRCodeScale { get; set; }

        public ErrorCorrection QRCodeErrorCorrect { get; set; }

        public Bitmap Encode(string content)
        {
            using (var generator = new QRCodeGenerator())
            using (var data = generator.CreateQrCode(content, (QRCodeGenerator.ECCLevel)(int)QRCodeErrorCorrect))
            using (var code = new QRCoder.QRCode(data))
            {
                return code.GetGraphic(QRCodeScale);
            }
        }
    }
}
