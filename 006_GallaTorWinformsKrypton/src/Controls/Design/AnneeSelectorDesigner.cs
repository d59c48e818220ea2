/*
 * Supplies the design-time smart-tag panel for an AnneeSelector: each read of ActionLists builds a
 * new collection holding one AnneeSelectorActionList bound to the designed control.
 */
using System.ComponentModel.Design;
using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    internal sealed class AnneeSelectorDesigner : GenericControlDesigner<AnneeSelector>
    {
        public override DesignerActionListCollection ActionLists
        {
            get
            {
                var lists = new DesignerActionListCollection();
                var actionList = new AnneeSelectorActionList(Control);
                lists.Add(actionList);
                return lists;
            }
        }
    }
}
