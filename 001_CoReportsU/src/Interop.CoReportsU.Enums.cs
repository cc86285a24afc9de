/*
 * Named integer constants for a reporting component, covering line styles, kinds of report object,
 * output targets, PDF417 and QR barcode options, polygon kinds, separators, text effects and
 * vertical alignment. Each member has an explicit value, so the number stored or passed for a
 * member stays fixed even if members are reordered.
 */
namespace CoReportsU
{
    public enum corLineStyle
    {
        corLineNone = 0,
        corLineSolid = 1,
        corLineDash = 2,
        corLineDot = 3,
        corLineDashDot = 4,
        corLineDashDotDot = 5
    }

    public enum corObjectType
    {
        corLabel = 0,
        corLine = 1,
        corBox = 2,
        corCircle = 3,
        corArc = 4,
        corPolygon = 5,
        corPicture = 6,
        corBarcode = 7,
        corData = 8,
        corList = 9,
        corImage = 10,
        corOle = 11,
        corText = 12,
        corPdf417 = 13,
        corQR = 14
    }

    public enum corOutput
    {
        corOutputNone = 0,
        corOutputPrinter = 1,
        corOutputDocument = 2,
        corOutputDC = 3,
        corOutputOption = 4
    }

    public enum corPdfDataDivide
    {
        corPdfDataAuto = 0,
        corPdfDataOneByOne = 1
    }

    public enum corPdfDataType
    {
        corPdfDataTypeBinary = 0,
        corPdfDataTypeFileName = 1
    }

    /// <summary>
    /// Numbering starts at 1, so the default value of this enum, 0, matches no named member.
    /// </summary>
    public enum corPdfEccSelect
    {
        corPdfEccPercent = 1,
        corPdfEccLevel = 2
    }

    public enum corPdfFlip
    {
        corPdfFlipNone = 0,
        corPdfFlipVertical = 1,
        corPdfFlipHorizontal = 2,
        /// <summary>
        /// Both has value 3, which equals Vertical OR Horizontal (1 | 2), although the enum has no
        /// Flags attribute.
        /// </summary>
        corPdfFlipBoth = 3
    }

    public enum corPolyType
    {
        corPolyPoly = 0,
        corPolyLine = 1,
        corCurve = 2,
        corClosedCurve = 3
    }

    public enum corQRDataDivide
    {
        corQRDataAuto = 0,
        corQRDataOneByOne = 1
    }

    public enum corQRDataType
    {
        corQRDataTypeBinary = 0,
        corQRDataTypeFileName = 1
    }

    public enum corQREccLevel
    {
        corQREccLevelL = 0,
        /// <summary>
        /// The four levels rise in numeric order from L at 0 to H at 3.
        /// </summary>
        corQREccLevelM = 1,
        corQREccLevelQ = 2,
        corQREccLevelH = 3
    }

    public enum corQRMask
    {
        corQRMaskAuto = 0,
        /// <summary>
        /// Mask numbers are shifted up by one because Auto takes 0, so corQRMask3 is 4, and None
        /// follows at 9.
        /// </summary>
        corQRMask0 = 1,
        corQRMask1 = 2,
        corQRMask2 = 3,
        corQRMask3 = 4,
        corQRMask4 = 5,
        corQRMask5 = 6,
        corQRMask6 = 7,
        corQRMask7 = 8,
        corQRMaskNone = 9
    }

    public enum corQRModel
    {
        corQRModel1 = 0,
        corQRModel2 = 1
    }

    public enum corSeparatorType
    {
        /// <summary>
        /// Members are declared out of numeric order. Comma is 1, Space is 2 and Tab is 3, and
        /// there is no member with value 0.
        /// </summary>
        corSeparatorSpace = 2,
        corSeparatorComma = 1,
        corSeparatorTab = 3
    }

    public enum corTextEffects
    {
        corTextEffectsNone = 0,
        corTextEffectsShadow = 1,
        corTextEffectsOutline = 2,
        /// <summary>
        /// Only this member matches a sum of others (1 + 2). Emboss and Engrave simply continue the
        /// numbering at 4 and 5.
        /// </summary>
        corTextEffectsShadowAndOutline = 3,
        corTextEffectsEmboss = 4,
        corTextEffectsEngrave = 5
    }

    public enum corVerticalAlignment
    {
        corAlignVerticalTop = 0,
        corAlignVerticalCenter = 1,
        corAlignVerticalBottom = 2
    }
}
