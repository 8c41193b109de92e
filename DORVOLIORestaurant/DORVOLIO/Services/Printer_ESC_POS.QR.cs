namespace DORVOLIO.Services
{
    public partial class Printer_ESC_POS
    {
        /// <summary>Settings of a QR symbol, as values for QrCode.</summary>
        public class MODEL_ENUM
        {
            public enum ECSINGLE
            {
                GS_DISABLE = QR_ECLEVEL_L
            }
        }

        /// <summary>Error correction levels of a QR symbol.</summary>
        public enum QR_ERROR
        {
            QR_MODE__M = QR_ECLEVEL_M
        }
    }
}
