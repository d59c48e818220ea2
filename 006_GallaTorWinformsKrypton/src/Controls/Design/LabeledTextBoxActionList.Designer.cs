using System.ComponentModel;
using System.Windows.Forms;

using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    internal sealed class LabeledTextBoxActionList : GenericDesignerActionList<LabeledTextBox>
    {
        public LabeledTextBoxActionList(LabeledTextBox component)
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

        public System.Drawing.Color TextBackColor
        {
            get { return this.Component.TextBackColor; }
            set { TypeDescriptor.GetProperties(this.Component)["TextBackColor"].SetValue(this.Component, value); }
        }

        public bool ReadOnly
        {
            get { return this.Component.ReadOnly; }
            set { TypeDescriptor.GetProperties(this.Component)["ReadOnly"].SetValue(this.Component, value); }
        }

        public bool Multiline
        {
            get { return this.Component.Multiline; }
            set { TypeDescriptor.GetProperties(this.Component)["Multiline"].SetValue(this.Component, value); }
        }

        public System.Windows.Forms.ScrollBars ScrollBars
        {
            get { return this.Component.ScrollBars; }
            set { TypeDescriptor.GetProperties(this.Component)["ScrollBars"].SetValue(this.Component, value); }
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

        public string Text
        {
            get { return this.Component.Text; }
            set { TypeDescriptor.GetProperties(this.Component)["Text"].SetValue(this.Component, value); }
        }

        public HorizontalAlignment TextAlign
        {
            get { return this.Component.TextAlign; }
            set { TypeDescriptor.GetProperties(this.Component)["TextAlign"].SetValue(this.Component, value); }
        }

        public int MaxLength
        {
            get { return this.Component.MaxLength; }
            set { TypeDescriptor.GetProperties(this.Component)["MaxLength"].SetValue(this.Component, value); }
        }

        public CharacterCasing CharacterCasing
        {
            get { return this.Component.CharacterCasing; }
            set { TypeDescriptor.GetProperties(this.Component)["CharacterCasing"].SetValue(this.Component, value); }
        }

        public override System.ComponentModel.Design.DesignerActionItemCollection GetSortedActionItems()
        {
            System.ComponentModel.Design.DesignerActionItemCollection itemsSorted = new System.ComponentModel.Design.DesignerActionItemCollection();

            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionHeaderItem("Apparence", "Apparence"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("ReadOnly", "ReadOnly", "Apparence", "Définissez si le contrôle est en lecture seule"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("TextEnabled", "TextEnabled", "Apparence", "Définissez si le contrôle est activé"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("ShowLabel", "ShowLabel", "Apparence", "Définissez si le titre affiché"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("LabelText", "LabelText", "Apparence", "Titre affiché"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("TextBackColor", "TextBackColor", "Apparence", "Couleur de fond du texte"));

            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionHeaderItem("Gestion du texte", "Texte"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("Text", "Text", "Texte", "Définissez le texte"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("TextAlign", "TextAlign", "Texte", "Définissez l'alignement"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("MaxLength", "MaxLength", "Texte", "Définissez la longueur maximale du texte"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("CharacterCasing", "CharacterCasing", "Texte", "Définissez la case des caractères"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("Multiline", "Multiline", "Texte", "Définissez si le texte peut s'afficher sur plusieures lignes"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("ScrollBars", "ScrollBars", "Texte", "Définissez si des barre de défilement doivent s'afficher"));

            return itemsSorted;
        }
    }
}
