using System;
using System.ComponentModel;
using System.Windows.Forms;

using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
    internal sealed class LabeledSelectFolderTextBoxActionList : GenericDesignerActionList<LabeledSelectFolderTextBox>
    {
        public LabeledSelectFolderTextBoxActionList(LabeledSelectFolderTextBox component)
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

        public string NomRepertoire
        {
            get { return this.Component.NomRepertoire; }
            set { TypeDescriptor.GetProperties(this.Component)["NomRepertoire"].SetValue(this.Component, value); }
        }

        public Environment.SpecialFolder RootFolder
        {
            get { return this.Component.RootFolder; }
            set { TypeDescriptor.GetProperties(this.Component)["RootFolder"].SetValue(this.Component, value); }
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
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("NomRepertoire", "NomRepertoire", "Répertoire", "Définissez le nom complet du répertoire"));
            itemsSorted.Add(new System.ComponentModel.Design.DesignerActionPropertyItem("RootFolder", "RootFolder", "Répertoire", "Définissez le chemin du répertoire initial"));

            return itemsSorted;
        }
    }

    /// <summary>
    /// Provides the designer functionality for the <see cref="LabeledSelectFolderTextBox"/> class.
    /// </summary>
    internal sealed class LabeledSelectFolderTextBoxDesigner : GenericControlDesigner<LabeledSelectFolderTextBox>
    {
        public override System.ComponentModel.Design.DesignerActionListCollection ActionLists
        {
            get
            {
                System.ComponentModel.Design.DesignerActionListCollection actions = new System.ComponentModel.Design.DesignerActionListCollection();
                LabeledSelectFolderTextBoxActionList list = new LabeledSelectFolderTextBoxActionList(this.Control);
                actions.Add(list);
                return actions;
            }
        }
    }
}
