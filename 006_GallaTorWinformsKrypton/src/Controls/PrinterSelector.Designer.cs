using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using GallaTor.UI.Specialized;

namespace GallaTor.Winforms.Krypton.Controls
{
	[DesignerAttribute(typeof(GallaTor.Winforms.Krypton.Controls.Design.PrinterSelectorDesigner))]
	[DefaultEventAttribute("PrinterChanged")]
	public sealed partial class PrinterSelector : KryptonUserControl
	{
		
		#region " Variables "

		private bool _resizing;
		private bool _listeEnabled = true;
		private bool _showLabel = true;
		private string _titre = "Imprimante";

		#endregion
		
		
		#region " Windows Form Code "
		
		// Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;
		
		private LabeledComboBox cmbGeneric;

		#endregion
		#region " Constructeurs "

		public PrinterSelector()
		{
			InitializeComponent();
			Enabled = true;
			Height = cmbGeneric.Height;

			MajControl();
		}

		#endregion
		#region " Evenements "

		/// <summary>
		/// Event qui indique que l'imprimante a changé.
		/// </summary>
		[Category("Données")]
		[Description("Evènement associé au changement d'imprimante")]
		[Browsable(true)]
		public event EventHandler PrinterChanged;
		private void OnPrinterChanged(EventArgs e)
		{
			var oldPrinterName = SelectedPrinterName;

			var printer = cmbGeneric.SelectedItem as StringComboItem;
			SelectedPrinterName = printer?.Id;

			if((oldPrinterName ?? "") != (SelectedPrinterName ?? ""))
			{
				var evt = PrinterChanged;
				if (evt != null)
					evt(this, e);
			}
		}

		/// <summary>
		/// Event qui indique que la liste des imprimantes est initialisée.
		/// </summary>
		[Category("Données")]
		[Description("Evènement associé à la fin de l'initialisation de la liste des imprimantes")]
		[Browsable(true)]
		public event EventHandler PrintersListInitialized;
		private void OnPrintersListInitialized(EventArgs e)
		{
			var evt = PrintersListInitialized;
			if (evt != null)
				evt(this, e);

			PrinterChanged?.Invoke(this, e);
		}
		#endregion
		#region " Méthodes "
		public new void Focus()
		{
			cmbGeneric.Focus();
		}

		protected override void OnEndInit()
		{
			base.OnEndInit();

			ReloadPrinters();
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);

			if(!_resizing)
			{
				OnResize(System.EventArgs.Empty);
			}
		}

		protected override void OnResize(System.EventArgs e)
		{
			//pour éviter une récursion liée à OnResize
			if(_resizing)
			{
				return;
			}

			if(Height != cmbGeneric.Height)
			{
				Height = cmbGeneric.Height;
			}

			if(cmbGeneric.MinimumWidth >= Width)
			{
				_resizing = true;
				Width = cmbGeneric.MinimumWidth;
				_resizing = false;
			}

			base.OnResize(e);
		} 

		#endregion
		#region " Propriétés "

		//enabled

		[Obsolete("Utiliser ListeEnabled à la place de Enabled.")]
		new public bool Enabled
		{
			get
			{
				return base.Enabled;
			}
			set
			{
				base.Enabled = value;
			}
		}

		//listenabled

		[Browsable(true)]
		[Category("Apparence")]
		[DefaultValue(true)]
		[Bindable(true)]
		public bool ListeEnabled
		{
			get
			{
				return _listeEnabled;
			}
			set
			{
				_listeEnabled = value;
				MajControl();
			}
		}

		//showlabel

		[Browsable(true)]
		[Category("Apparence")]
		[DefaultValue(true)]
		[Bindable(true)]
		public bool ShowLabel
		{
			get
			{
				return _showLabel;
			}
			set
			{
				_showLabel = value;
				MajControl();
			}
		}

		[Browsable(true)]
		[Category("Apparence")]
		[DefaultValue("Imprimante")]
		[Bindable(true)]
		public string LabelText
		{
			get
			{
				return _titre;
			}
			set
			{
				_titre = value;
				MajControl();
			}
		}

		[Browsable(true)]
		[Category("Apparence")]
		[DefaultValue(BackStyleType.Form)]
		[Bindable(true)]
		public new BackStyleType BackStyleType
		{
			get
			{
				return base.BackStyleType;
			}
			set
			{
				base.BackStyleType = value;
				MajControl();
			}
		}

		[Browsable(false)]
		[Category("Données")]
		[Bindable(false)]
		public int Count
		{
			get
			{
				return cmbGeneric.Count;
			}
		}

		/// <summary>
		/// Nom de l'imprimante sélectionnée
		/// </summary>
		/// <value></value>
		/// <returns></returns>
		/// <remarks>Read-only</remarks>
		[Browsable(false)]
		[Category("Données")]
		[Bindable(false)]
		public string SelectedPrinterName
		{
			get;
			private set;
		}

		#endregion
		#region " Méthodes "

		public void ReloadPrinters()
		{
			if(!DesignMode)
			{
				var printersList = new StringComboItemCollection();

				cmbGeneric.Clear();

				if(System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count == 0)
				{
					//impossible de lire la liste des imprimantes, on charge une liste vide et on sort
					return;
				}

				for(int i = 0, loopTo = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1; i <= loopTo; i++)
				{
					var printerName = System.Drawing.Printing.PrinterSettings.InstalledPrinters[i];
					printersList.Add(printerName, printerName);
				}

				cmbGeneric.Initialize(printersList);
				SelectDefautPrinter();
			}
			MajControl();
		}

		//mise à jour des contrôles enfants
		private void MajControl()
		{
			cmbGeneric.Titre = _titre;
			cmbGeneric.BackStyleType = BackStyleType;
			cmbGeneric.ShowLabel = _showLabel;
			cmbGeneric.ListeEnabled = _listeEnabled;
		}

		public void SelectDefautPrinter()
		{
			if(cmbGeneric.Count > 0)
			{
				var printer = new System.Drawing.Printing.PrinterSettings();
				cmbGeneric.SelectedValue = printer.PrinterName;
			}
		}

		#endregion
		#region " Evenements "

		private void CmbGeneric_ValueChanged(object sender, System.EventArgs e)
		{
			OnPrinterChanged(e);
		}

		private void CmbGeneric_ItemsListInitialized(object sender, EventArgs e)
		{
			OnPrintersListInitialized(e);
		}
		#endregion
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			if(disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			cmbGeneric = new LabeledComboBox();
			((System.ComponentModel.ISupportInitialize)cmbGeneric).BeginInit();
			((System.ComponentModel.ISupportInitialize)this).BeginInit();
			SuspendLayout();
			cmbGeneric.Dock = System.Windows.Forms.DockStyle.Fill;
			cmbGeneric.Font = new System.Drawing.Font("Arial", 8.25f);
			cmbGeneric.Location = new System.Drawing.Point(0, 0);
			cmbGeneric.MinimumSize = new System.Drawing.Size(40, 0);
			cmbGeneric.Name = "cmbGeneric";
			cmbGeneric.Size = new System.Drawing.Size(209, 21);
			cmbGeneric.TabIndex = 3;
			cmbGeneric.Titre = "Imprimante";
			cmbGeneric.ValueChanged += CmbGeneric_ValueChanged;
			cmbGeneric.ItemsListInitialized += CmbGeneric_ItemsListInitialized;
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			Controls.Add(cmbGeneric);
			Font = new System.Drawing.Font("Arial", 8.25f);
			Name = "PrinterSelector";
			Size = new System.Drawing.Size(209, 21);
			((System.ComponentModel.ISupportInitialize)cmbGeneric).EndInit();
			((System.ComponentModel.ISupportInitialize)this).EndInit();
			ResumeLayout(false);
		}
	}
}
