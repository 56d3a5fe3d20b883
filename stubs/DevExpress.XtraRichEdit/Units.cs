// Stand-in for DevExpress.XtraRichEdit: unit conversions. Document units are 1/300 inch, the unit
// of every length in the document model.
namespace DevExpress.XtraRichEdit.Utils
{
    public static class Units
    {
        public static float DocumentsToCentimetersF(float value)
        {
            return value * 2.54f / 300f;
        }

        public static float CentimetersToDocumentsF(float value)
        {
            return value * 300f / 2.54f;
        }

        public static float DocumentsToPixelsF(float value, float dpi)
        {
            return value * dpi / 300f;
        }

        internal static int DocumentsToTwips(float value)
        {
            return (int)System.Math.Round(value * 4.8f);
        }

        internal static float TwipsToDocuments(float value)
        {
            return value / 4.8f;
        }

        internal static float DocumentsToPoints(float value)
        {
            return value * 72f / 300f;
        }

        internal static float PointsToDocuments(float value)
        {
            return value * 300f / 72f;
        }
    }
}
