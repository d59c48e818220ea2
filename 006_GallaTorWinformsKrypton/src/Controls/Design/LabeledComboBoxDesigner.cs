/*
 * Provides the smart-tag panel for a LabeledComboBox in the designer. LabeledComboBoxDesigner
 * wraps the designed control in a LabeledComboBoxActionList, which exposes four control properties
 * in one Apparence group. Reads go straight to the control, and writes go through the control's
 * PropertyDescriptor so that the designer records them as component changes.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    internal sealed class LabeledComboBoxActionList : GenericDesignerActionList<LabeledComboBox>
    {
        public LabeledComboBoxActionList(LabeledComboBox component)
            : base(component)
        {
        }

        public BackStyleType BackStyleType
        {
            get { return Component.BackStyleType; }
            set
            {
                // Going through the descriptor records the enum change as an undoable component
                // change. The key string must equal the property name, or the lookup yields null.
                var pd = TypeDescriptor.GetProperties(Component)["BackStyleType"];
                pd.SetValue(Component, value);
            }
        }

        public bool ListeEnabled
        {
            get { return Component.ListeEnabled; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["ListeEnabled"];
                pd.SetValue(Component, value);
            }
        }

        public bool ShowLabel
        {
            get { return Component.ShowLabel; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["ShowLabel"];
                pd.SetValue(Component, value);
            }
        }

        public string Titre
        {
            get { return Component.Titre; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["Titre"];
                pd.SetValue(Component, value);
            }
        }

        /// <summary>
        /// All four rows use category Apparence, so they sit under the single header in this order:
        /// BackStyleType, ListeEnabled, ShowLabel, Titre.
        /// </summary>
        public override DesignerActionItemCollection GetSortedActionItems()
        {
            var items = new DesignerActionItemCollection
                            {
                                new DesignerActionHeaderItem("Apparence", "Apparence"),
                                new DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"),
                                new DesignerActionPropertyItem("ListeEnabled", "ListeEnabled", "Apparence", "Définissez si le contrôle est activé"),
                                new DesignerActionPropertyItem("ShowLabel", "ShowLabel", "Apparence", "Définissez si le titre est affiché"),
                                new DesignerActionPropertyItem("Titre", "Titre", "Apparence", "Titre affiché")
                            };
            return items;
        }
    }

    /// <summary>
    /// ActionLists builds a new collection holding one action list over the designed control on
    /// every read.
    /// </summary>
    internal sealed class LabeledComboBoxDesigner : GenericControlDesigner<LabeledComboBox>
    {
        public override DesignerActionListCollection ActionLists
        {
            get
            {
                var lists = new DesignerActionListCollection();
                var actionList = new LabeledComboBoxActionList(Control);
                lists.Add(actionList);
                return lists;
            }
        }
    }
}
