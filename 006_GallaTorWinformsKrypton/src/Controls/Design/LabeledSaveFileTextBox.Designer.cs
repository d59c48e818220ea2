using System.ComponentModel;
using System.Windows.Forms;

using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    internal sealed class LabeledSaveFileTextBoxActionList : GenericDesignerActionList<LabeledSaveFileTextBox>
    {
        public LabeledSaveFileTextBoxActionList(LabeledSaveFileTextBox component)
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

        public string Text
        {
            get { return ((Control)this.Component).Text; }
            set { TypeDescriptor.GetProperties(this.Component)["Text"].SetValue(this.Component, value); }
        }

        public string NomFichier
        {
            get { return this.Component.NomFichier; }
            set { TypeDescriptor.GetProperties(this.Component)["NomFichier"].SetValue(this.Component, value); }
        }

        public string InitialDirectory
        {
            get { return this.Component.InitialDirectory; }
            set { TypeDescriptor.GetProperties(this.Component)["InitialDirectory"].SetValue(this.Component, value); }
        }

        public string Filter
        {
            get { return this.Component.Filter; }
            set { TypeDescriptor.GetProperties(this.Component)["Filter"].SetValue(this.Component, value); }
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

            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionHeaderItem("Gestion du fichier", "Fichier"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("NomFichier", "NomFichier", "Fichier", "Définissez le nom complet du fichier"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("InitialDirectory", "InitialDirectory", "Fichier", "Définissez le chemin du répertoire initial"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("Filter", "Filter", "Fichier", "Filtre pour définir les extensions de fichier à sélectionner"));

            return itemsSorted;
        }
    }

    /// <summary>
    /// Provides the designer functionality for the <see cref="LabeledSaveFileTextBox"/> class.
    /// </summary>
    internal sealed class LabeledSaveFileTextBoxDesigner : GenericControlDesigner<LabeledSaveFileTextBox>
    {
        public override System.ComponentModel.Design.DesignerActionListCollection ActionLists
        {
            get
            {
                System.ComponentModel.Design.DesignerActionListCollection actions = new System.ComponentModel.Design.DesignerActionListCollection();
                LabeledSaveFileTextBoxActionList list = new LabeledSaveFileTextBoxActionList(this.Control);
                actions.Add(list);
                return actions;
            }
        }
    }
}
