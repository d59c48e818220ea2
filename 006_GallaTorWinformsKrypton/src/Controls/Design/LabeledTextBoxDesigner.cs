using System.ComponentModel.Design;
using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    /// <summary>
    /// Designer for LabeledTextBox exposing the LabeledTextBoxActionList on the smart tag.
    /// </summary>
    internal sealed class LabeledTextBoxDesigner : GenericControlDesigner<LabeledTextBox>
    {
        public override DesignerActionListCollection ActionLists
        {
            get
            {
                var lists = new DesignerActionListCollection();
                lists.Add(new LabeledTextBoxActionList(Control));
                return lists;
            }
        }
    }
}
