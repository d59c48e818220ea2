/*
 * Builds the design-time smart-tag panel for a DecimalTextBox. DecimalTextBoxDesigner hands the
 * designed control to a DecimalTextBoxActionList. Its GetSortedActionItems lays out two groups,
 * Apparence and Nombre, and each row binds by name to one of the list's properties. Those
 * properties read the control directly and write through its PropertyDescriptor, so a panel edit
 * raises designer change notifications, as one made in the Properties window does.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    internal sealed class DecimalTextBoxActionList : GenericDesignerActionList<DecimalTextBox>
    {
        public DecimalTextBoxActionList(DecimalTextBox component)
            : base(component)
        {
        }

        public bool ReadOnly
        {
            get { return Component.ReadOnly; }
            set
            {
                // The string must equal the control's property name: for an unknown name the
                // indexer returns null and SetValue would then fail.
                var pd = TypeDescriptor.GetProperties(Component)["ReadOnly"];
                pd.SetValue(Component, value);
            }
        }

        public bool TextEnabled
        {
            get { return Component.TextEnabled; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["TextEnabled"];
                pd.SetValue(Component, value);
            }
        }

        public HorizontalAlignment TextAlign
        {
            get { return Component.TextAlign; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["TextAlign"];
                pd.SetValue(Component, value);
            }
        }

        public decimal Value
        {
            get { return Component.Value; }
            set
            {
                // Value, MinimumValue and MaximumValue are written one descriptor call at a time.
                // The control's setter runs inside each SetValue, so the control receives them in
                // the order the user edits them.
                var pd = TypeDescriptor.GetProperties(Component)["Value"];
                pd.SetValue(Component, value);
            }
        }

        public decimal MinimumValue
        {
            get { return Component.MinimumValue; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["MinimumValue"];
                pd.SetValue(Component, value);
            }
        }

        public decimal MaximumValue
        {
            get { return Component.MaximumValue; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["MaximumValue"];
                pd.SetValue(Component, value);
            }
        }

        public int MaximumDecimales
        {
            get { return Component.MaximumDecimales; }
            set
            {
                // MaximumDecimales is an int; the panel tooltip tells users that -1 lifts the
                // limit on decimals, and the MaxLength row below states the same -1 convention for
                // its character count.
                var pd = TypeDescriptor.GetProperties(Component)["MaximumDecimales"];
                pd.SetValue(Component, value);
            }
        }

        public bool ShowZero
        {
            get { return Component.ShowZero; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["ShowZero"];
                pd.SetValue(Component, value);
            }
        }

        public int MaxLength
        {
            get { return Component.MaxLength; }
            set
            {
                var pd = TypeDescriptor.GetProperties(Component)["MaxLength"];
                pd.SetValue(Component, value);
            }
        }

        /// <summary>
        /// Rows appear in this order. A row is placed under the header whose category string,
        /// Apparence or Nombre, equals its third argument, and its first argument must name a
        /// public property of this class. The fourth argument is the French tooltip shown beside
        /// the row.
        /// </summary>
        public override DesignerActionItemCollection GetSortedActionItems()
        {
            var items = new DesignerActionItemCollection
                            {
                                new DesignerActionHeaderItem("Apparence", "Apparence"),
                                new DesignerActionPropertyItem("ReadOnly", "ReadOnly", "Apparence", "Définissez si le contrôle est en lecture seule"),
                                new DesignerActionPropertyItem("TextEnabled", "TextEnabled", "Apparence", "Définissez si le contrôle est activé"),
                                new DesignerActionPropertyItem("ShowZero", "ShowZero", "Apparence", "Définissez si le contrôle affiche '0' lorque la valeur est nulle"),
                                new DesignerActionPropertyItem("TextAlign", "TextAlign", "Apparence", "Définissez l'alignement du texte"),
                                new DesignerActionHeaderItem("Gestion du nombre décimal", "Nombre"),
                                new DesignerActionPropertyItem("Value", "Value", "Nombre", "Définissez la valeur du nombre décimal"),
                                new DesignerActionPropertyItem("MinimumValue", "MinimumValue", "Nombre", "Définissez la valeur minimum autorisée"),
                                new DesignerActionPropertyItem("MaximumValue", "MaximumValue", "Nombre", "Définissez la valeur maximum autorisée"),
                                new DesignerActionPropertyItem("MaximumDecimales", "MaximumDecimales", "Nombre", "Définissez le nombre maximum de decimales autorisées (-1 : pas de limite)"),
                                new DesignerActionPropertyItem("MaxLength", "MaxLength", "Nombre", "Nombre maximum de caractères pour former le nombre (-1 : pas de limite)")
                            };
            return items;
        }
    }

    /// <summary>
    /// Every read of ActionLists returns a new collection with one action list over the designed
    /// control; nothing is cached in the designer.
    /// </summary>
    internal sealed class DecimalTextBoxDesigner : GenericControlDesigner<DecimalTextBox>
    {
        public override DesignerActionListCollection ActionLists
        {
            get
            {
                var lists = new DesignerActionListCollection();
                var actionList = new DecimalTextBoxActionList(Control);
                lists.Add(actionList);
                return lists;
            }
        }
    }
}
