using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    /// <summary>
    /// Designer for PrinterSelector.
    /// </summary>
    internal sealed class PrinterSelectorDesigner : GenericControlDesigner<PrinterSelector>
    {
    }
}
