/*
 * Gives a DateSelector its smart-tag panel in the forms designer. DateSelectorDesigner's
 * ActionLists getter wraps the designed control in a DateSelectorActionList. The designer action
 * service then calls GetSortedActionItems for the layout and binds each property row, by member
 * name, to the action-list property of that name. Each of those properties reads the control
 * directly and writes through the control's PropertyDescriptor, the same path the Properties
 * window uses. The action list holds no state of its own beyond the control it wraps.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    /// <summary>
    /// Panel model for one DateSelector: each public property mirrors the control property of the
    /// same name, and that name is also the key string for the descriptor lookup and the member
    /// name in the matching DesignerActionPropertyItem.
    /// </summary>
    internal sealed class DateSelectorActionList : GenericDesignerActionList<DateSelector>
    {
        public DateSelectorActionList(DateSelector component)
            : base(component)
        {
        }

        public DateTimePickerFormat Format
        {
            get { return Component.Format; }
            set
            {
                // Setting through the PropertyDescriptor rather than assigning Component.Format
                // makes the designer raise component changing and changed notifications, which
                // mark the form modified, record an undo step and let the new value be serialized;
                // a plain assignment would skip those notifications.
                var pd = TypeDescriptor.GetProperties(Component)["Format"];
                pd.SetValue(Component, value);
            }
        }

        public bool ShowUpDown
        {
            get { return Component.ShowUpDown; }
            set
            {
                // The key must match the control's property name exactly: the indexer returns null
                // for an unknown name, and the SetValue call on the next line would then fail.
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
                var pd = TypeDescriptor.GetProperties(Component)["Checked"];
                pd.SetValue(Component, value);
            }
        }

        public bool Enabled
        {
            // Enabled and Visible are read through a cast to Control, so the getter takes the base
            // Control value. The setter writes whichever descriptor TypeDescriptor reports for
            // that name on the component.
            get { return ((Control)Component).Enabled; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["Enabled"];
                pd.SetValue(Component, value);
            }
        }

        public bool Visible
        {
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

        public System.DateTime Value
        {
            get { return Component.Value; }
            set
            {
                // Value, MinDate and MaxDate are written by separate descriptor calls, and the
                // control's own setter runs inside each SetValue, so the control sees them in the
                // order the user edits them in the panel.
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
        /// Rows are shown in the order of this collection. A header opens a group, and a property
        /// row sits under the header whose category string, here ApparenceDate or Date, equals its
        /// third argument. The first argument names the action-list property to bind, the second is
        /// the label and the fourth the tooltip, so renaming a property means renaming its string
        /// here too.
        /// </summary>
        public override DesignerActionItemCollection GetSortedActionItems()
        {
            var items = new DesignerActionItemCollection
                            {
                                new DesignerActionHeaderItem("Apparence de la date", "ApparenceDate"),
                                new DesignerActionPropertyItem("Format", "Format", "ApparenceDate", "Définissez le format de date"),
                                new DesignerActionPropertyItem("CustomFormat", "CustomFormat", "ApparenceDate", "Définissez un format de date personnalisé"),
                                new DesignerActionPropertyItem("CustomNullText", "CustomNullText", "ApparenceDate", "Définissez un texte personnalisé si la date n'est pas définie"),
                                new DesignerActionPropertyItem("Enabled", "Enabled", "ApparenceDate", "Définissez si le contrôle est activé"),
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
    /// Each read of ActionLists yields a new collection whose single list wraps the designed
    /// DateSelector, so the designer itself keeps no panel state.
    /// </summary>
    internal sealed class DateSelectorDesigner : GenericControlDesigner<DateSelector>
    {
        public override DesignerActionListCollection ActionLists
        {
            get
            {
                var lists = new DesignerActionListCollection();
                var actionList = new DateSelectorActionList(Control);
                lists.Add(actionList);
                return lists;
            }
        }
    }
}
