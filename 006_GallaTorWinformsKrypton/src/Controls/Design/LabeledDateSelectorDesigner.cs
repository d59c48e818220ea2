/*
 * Gives a LabeledDateSelector its smart-tag panel at design time. LabeledDateSelectorDesigner
 * passes the designed control to a LabeledDateSelectorActionList. The designer action service
 * reads that list's GetSortedActionItems for a three-group layout and binds each row by member
 * name to the list property of the same name. Every such property reads the control and writes
 * through the control's PropertyDescriptor, so the designer records a panel edit as a component
 * change. The date rows match those of the DateSelector panel, with DateEnabled in place of
 * Enabled and label rows added in front.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    /// <summary>
    /// Each public property wraps the control property whose name serves as its own name, as the
    /// descriptor key string and as the member name in GetSortedActionItems, so all three must
    /// change together.
    /// </summary>
    internal sealed class LabeledDateSelectorActionList : GenericDesignerActionList<LabeledDateSelector>
    {
        public LabeledDateSelectorActionList(LabeledDateSelector component)
            : base(component)
        {
        }

        public BackStyleType BackStyleType
        {
            get { return Component.BackStyleType; }
            set
            {
                // Writing through the PropertyDescriptor makes the designer raise component
                // changing and changed notifications around the set. Those notifications mark the
                // form modified, create an undo step and let the new value be serialized;
                // assigning Component.BackStyleType directly would skip them.
                var pd = TypeDescriptor.GetProperties(Component)["BackStyleType"];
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

        public string LabelText
        {
            get { return Component.LabelText; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["LabelText"];
                pd.SetValue(Component, value);
            }
        }

        /// <summary>
        /// DateEnabled is the enable switch this panel offers; unlike the DateSelector panel, it
        /// has no Enabled row.
        /// </summary>
        public bool DateEnabled
        {
            get { return Component.DateEnabled; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["DateEnabled"];
                pd.SetValue(Component, value);
            }
        }

        public bool Visible
        {
            // Visible is read through a cast to Control, so the getter takes the base Control
            // value, while the setter writes whichever Visible descriptor TypeDescriptor reports
            // for the component.
            get { return ((Control)Component).Visible; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["Visible"];
                pd.SetValue(Component, value);
            }
        }

        public bool ReadOnly
        {
            get { return Component.ReadOnly; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["ReadOnly"];
                pd.SetValue(Component, value);
            }
        }

        public DateTimePickerFormat Format
        {
            get { return Component.Format; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["Format"];
                pd.SetValue(Component, value);
            }
        }

        public bool ShowUpDown
        {
            get { return Component.ShowUpDown; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["ShowUpDown"];
                pd.SetValue(Component, value);
            }
        }

        public bool ShowCheckBox
        {
            get { return Component.ShowCheckBox; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["ShowCheckBox"];
                pd.SetValue(Component, value);
            }
        }

        public bool Checked
        {
            get { return Component.Checked; }
            set
            {
                // Checked and ShowCheckBox are written by separate descriptor calls, so toggling
                // one from this class leaves the other untouched.
                var pd = TypeDescriptor.GetProperties(Component)["Checked"];
                pd.SetValue(Component, value);
            }
        }

        public System.DateTime Value
        {
            get { return Component.Value; }
            set
            {
                // Value, MinDate and MaxDate are separate descriptor writes. The control's setter
                // runs inside each SetValue, so any constraint between them is whatever the
                // control applies at that moment, in the order the user edits them.
                var pd = TypeDescriptor.GetProperties(Component)["Value"];
                pd.SetValue(Component, value);
            }
        }

        public System.DateTime MinDate
        {
            get { return Component.MinDate; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["MinDate"];
                pd.SetValue(Component, value);
            }
        }

        public System.DateTime MaxDate
        {
            get { return Component.MaxDate; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["MaxDate"];
                pd.SetValue(Component, value);
            }
        }

        public string CustomFormat
        {
            get { return Component.CustomFormat; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["CustomFormat"];
                pd.SetValue(Component, value);
            }
        }

        public string CustomNullText
        {
            get { return Component.CustomNullText; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["CustomNullText"];
                pd.SetValue(Component, value);
            }
        }

        public bool ClearOnDeletePressed
        {
            get { return Component.ClearOnDeletePressed; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["ClearOnDeletePressed"];
                pd.SetValue(Component, value);
            }
        }

        /// <summary>
        /// Display order follows this collection: Apparence holds the label rows, ApparenceDate the
        /// date display rows and Date the value rows. A row joins the header whose category string
        /// equals its third argument. Its first argument must name a public property of this class,
        /// and its fourth argument is the tooltip text.
        /// </summary>
        public override DesignerActionItemCollection GetSortedActionItems()
        {
            var items = new DesignerActionItemCollection
                            {
                                new DesignerActionHeaderItem("Apparence", "Apparence"),
                                new DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"),
                                new DesignerActionPropertyItem("ShowLabel", "ShowLabel", "Apparence", "Définissez si le titre affiché"),
                                new DesignerActionPropertyItem("LabelText", "LabelText", "Apparence", "Titre affiché"),
                                new DesignerActionHeaderItem("Apparence de la date", "ApparenceDate"),
                                new DesignerActionPropertyItem("Format", "Format", "ApparenceDate", "Définissez le format de date"),
                                new DesignerActionPropertyItem("CustomFormat", "CustomFormat", "ApparenceDate", "Définissez un format de date personnalisé"),
                                new DesignerActionPropertyItem("CustomNullText", "CustomNullText", "ApparenceDate", "Définissez un texte personnalisé si la date n'est pas définie"),
                                new DesignerActionPropertyItem("DateEnabled", "DateEnabled", "ApparenceDate", "Définissez si le contrôle est activé"),
                                new DesignerActionPropertyItem("ReadOnly", "ReadOnly", "ApparenceDate", "Définissez si le contrôle est en lecture seule"),
                                new DesignerActionPropertyItem("Visible", "Visible", "ApparenceDate", "Définissez si le contrôle est visible"),
                                new DesignerActionPropertyItem("ShowUpDown", "ShowUpDown", "ApparenceDate", "Définissez si le contrôle utilise un UpDown pour la sélection"),
                                new DesignerActionPropertyItem("ShowCheckBox", "ShowCheckBox", "ApparenceDate", "Définissez si on affiche la case à cocher indiquant s'il y a une valeur"),
                                new DesignerActionHeaderItem("Gestion de la date", "Date"),
                                new DesignerActionPropertyItem("ClearOnDeletePressed", "ClearOnDeletePressed", "Date", "Définissez en tapant <Suppr.>, la date s'efface."),
                                new DesignerActionPropertyItem("Checked", "Checked", "Date", "Définissez si la date est définie"),
                                new DesignerActionPropertyItem("Value", "Value", "Date", "Définissez la date"),
                                new DesignerActionPropertyItem("MinDate", "MinDate", "Date", "Définissez la date minimum acceptée"),
                                new DesignerActionPropertyItem("MaxDate", "MaxDate", "Date", "Définissez la date maximum acceptée"),
                            };
            return items;
        }
    }

    /// <summary>
    /// ActionLists builds a new collection on every read, holding a single action list over the
    /// designed control, so no panel state lives in the designer.
    /// </summary>
    internal sealed class LabeledDateSelectorDesigner : GenericControlDesigner<LabeledDateSelector>
    {
        public override DesignerActionListCollection ActionLists
        {
            get
            {
                var lists = new DesignerActionListCollection();
                // Control yields the designed LabeledDateSelector, the type the action list's
                // constructor requires.
                var actionList = new LabeledDateSelectorActionList(Control);
                lists.Add(actionList);
                return lists;
            }
        }
    }
}
