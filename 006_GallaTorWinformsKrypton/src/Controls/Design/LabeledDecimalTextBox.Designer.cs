using System.ComponentModel;
using System.Windows.Forms;

using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    internal sealed class LabeledDecimalTextBoxActionList : GenericDesignerActionList<LabeledDecimalTextBox>
    {
        public LabeledDecimalTextBoxActionList(LabeledDecimalTextBox component)
            : base(component)
        {
        }

        public BackStyleType BackStyleType
        {
            get { return this.Component.BackStyleType; }
            set { TypeDescriptor.GetProperties(this.Component)["BackStyleType"].SetValue(this.Component, value); }
        }

        public bool TextEnabled
        {
            get { return this.Component.TextEnabled; }
            set { TypeDescriptor.GetProperties(this.Component)["TextEnabled"].SetValue(this.Component, value); }
        }

        public bool ReadOnly
        {
            get { return this.Component.ReadOnly; }
            set { TypeDescriptor.GetProperties(this.Component)["ReadOnly"].SetValue(this.Component, value); }
        }

        public bool ShowLabel
        {
            get { return this.Component.ShowLabel; }
            set { TypeDescriptor.GetProperties(this.Component)["ShowLabel"].SetValue(this.Component, value); }
        }

        public string LabelText
        {
            get { return this.Component.LabelText; }
            set { TypeDescriptor.GetProperties(this.Component)["LabelText"].SetValue(this.Component, value); }
        }

        public decimal Value
        {
            get { return this.Component.Value; }
            set { TypeDescriptor.GetProperties(this.Component)["Value"].SetValue(this.Component, value); }
        }

        public decimal MinimumValue
        {
            get { return this.Component.MinimumValue; }
            set { TypeDescriptor.GetProperties(this.Component)["MinimumValue"].SetValue(this.Component, value); }
        }

        public decimal MaximumValue
        {
            get { return this.Component.MaximumValue; }
            set { TypeDescriptor.GetProperties(this.Component)["MaximumValue"].SetValue(this.Component, value); }
        }

        public int MaximumDecimales
        {
            get { return this.Component.MaximumDecimales; }
            set { TypeDescriptor.GetProperties(this.Component)["MaximumDecimales"].SetValue(this.Component, value); }
        }

        public bool ShowZero
        {
            get { return this.Component.ShowZero; }
            set { TypeDescriptor.GetProperties(this.Component)["ShowZero"].SetValue(this.Component, value); }
        }

        public int MaxLength
        {
            get { return this.Component.MaxLength; }
            set { TypeDescriptor.GetProperties(this.Component)["MaxLength"].SetValue(this.Component, value); }
        }

        public HorizontalAlignment TextAlign
        {
            get { return this.Component.TextAlign; }
            set { TypeDescriptor.GetProperties(this.Component)["TextAlign"].SetValue(this.Component, value); }
        }

        public override System.ComponentModel.Design.DesignerActionItemCollection GetSortedActionItems()
        {
            System.ComponentModel.Design.DesignerActionItemCollection itemsSorted = new System.ComponentModel.Design.DesignerActionItemCollection();

            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionHeaderItem("Apparence", "Apparence"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("ShowLabel", "ShowLabel", "Apparence", "Définissez si le titre affiché"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("LabelText", "LabelText", "Apparence", "Titre affiché"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("ReadOnly", "ReadOnly", "Apparence", "Définissez si le contrôle est en lecture seule"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("TextEnabled", "TextEnabled", "Apparence", "Définissez si le contrôle est activé"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("ShowZero", "ShowZero", "Apparence", "Définissez si le contrôle affiche '0' lorque la valeur est nulle"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("TextAlign", "TextAlign", "Apparence", "Définissez l'alignement du texte"));

            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionHeaderItem("Gestion du nombre décimal", "Nombre"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("Value", "Value", "Nombre", "Définissez la valeur du nombre décimal"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("MinimumValue", "MinimumValue", "Nombre", "Définissez la valeur minimum autorisée"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("MaximumValue", "MaximumValue", "Nombre", "Définissez la valeur maximum autorisée"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("MaximumDecimales", "MaximumDecimales", "Nombre", "Définissez le nombre maximum de decimales autorisées (-1 : pas de limite)"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("MaxLength", "MaxLength", "Nombre", "Nombre maximum de caractères pour former le nombre (-1 : pas de limite)"));

            return itemsSorted;
        }
    }

    /// <summary>
    /// Provides the designer functionality for the <see cref="LabeledDecimalTextBox"/> class.
    /// </summary>
    internal sealed class LabeledDecimalTextBoxDesigner : GenericControlDesigner<LabeledDecimalTextBox>
    {
        public override System.ComponentModel.Design.DesignerActionListCollection ActionLists
        {
            get
            {
                System.ComponentModel.Design.DesignerActionListCollection actions = new System.ComponentModel.Design.DesignerActionListCollection();
                LabeledDecimalTextBoxActionList list = new LabeledDecimalTextBoxActionList(this.Control);
                actions.Add(list);
                return actions;
            }
        }
    }
}
