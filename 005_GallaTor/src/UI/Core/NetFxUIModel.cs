/*
 * UI model base that adds one print-preview event, raised through the protected virtual
 * OnUIGdiPrintPreviewUI.
 */
namespace GallaTor.UI.Core
{
    using System;

    public abstract class NetFxUIModel : BaseUIModel, IGdiUserInterfaceEvents
    {
        public event EventHandler<GdiPrintPreviewEventArgs> UIGdiPrintPreviewUI;
        protected virtual void OnUIGdiPrintPreviewUI(GdiPrintPreviewEventArgs e)
        {
            UIGdiPrintPreviewUI?.Invoke(this, e);
        }
    }
}
