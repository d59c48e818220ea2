// Stand-in: the NetOffice enums 004 uses (same names and values as the Office type libraries).
namespace NetOffice.WordApi.Enums
{
    public enum WdExportFormat { wdExportFormatPDF = 17, wdExportFormatXPS = 18 }
    public enum WdExportOptimizeFor { wdExportOptimizeForPrint = 0, wdExportOptimizeForOnScreen = 1 }
    public enum WdParagraphAlignment { wdAlignParagraphLeft = 0, wdAlignParagraphCenter = 1, wdAlignParagraphRight = 2, wdAlignParagraphJustify = 3 }
    public enum WdUnderline { wdUnderlineNone = 0, wdUnderlineSingle = 1 }
    public enum WdStoryType { wdMainTextStory = 1 }
}

namespace NetOffice.OfficeApi.Enums
{
    /// <summary>
    /// Only two members; Office's MsoTriState also has msoCTrue, msoTriStateToggle and
    /// msoTriStateMixed.
    /// </summary>
    public enum MsoTriState { msoTrue = -1, msoFalse = 0 }
    public enum MsoScaleFrom { msoScaleFromTopLeft = 0, msoScaleFromMiddle = 1, msoScaleFromBottomRight = 2 }
}

namespace NetOffice.ExcelApi.Enums
{
    public enum XlFileFormat { xlExcel8 = 56, xlWorkbookDefault = 51 }
}
