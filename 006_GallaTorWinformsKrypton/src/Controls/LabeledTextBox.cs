/*
 * A Krypton user control that pairs a title label with a text box and presents them as one text
 * input. Most properties read and write the inner txtGeneric directly. The text box's key, focus,
 * text and validation events are raised again through this control's own On* methods, so callers
 * subscribe to LabeledTextBox alone. MajControl re-applies label docking and visibility after
 * ShowLabel changes. OnResize holds the control's height to the text box's height and keeps the
 * width from dropping below the shown children.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ComponentFactory.Krypton.Toolkit;

namespace GallaTor.Winforms.Krypton.Controls
{
	[DesignerAttribute(typeof(GallaTor.Winforms.Krypton.Controls.Design.LabeledTextBoxDesigner))]
	[DefaultEventAttribute("TextChanged")]
	public sealed partial class LabeledTextBox : KryptonUserControl
	{

		#region " Constructeurs "

		public LabeledTextBox() : base()
		{
			// Must run first, because the child controls are created here and every line below
			// uses them.
			InitializeComponent();

			// MajControl reads this flag, so it is set before MajControl runs at the end of the
			// constructor.
			_showLabel = true;

			Enabled = true;

			txtGeneric.StateCommon.Content.Padding = KryptonUserControl.ContentPadding;

			// The designed size is 20 pixels high while the text box is 23, so the control is
			// snapped to the text box's height at once.
			Height = txtGeneric.Height;

			MajControl();
		}

		#endregion

		#region " Méthodes "

		/// <summary>
		/// Declared with new, so it runs only through a LabeledTextBox reference; a call through
		/// Control still focuses the outer control.
		/// </summary>
		new public void Focus()
		{
			txtGeneric.Focus();
		}

		#endregion

		#region " Evènements "

		/// <summary>
		/// Also runs whenever the inner text box resizes, through TxtGeneric_Resize. Setting Height
		/// here raises another resize, but the inequality check ends that once the heights match.
		/// </summary>
		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);

			if (Height != txtGeneric.Height)
			{
				Height = txtGeneric.Height;
			}

			if (_showLabel)
			{
				// Width floor: with a 39-pixel label and a 118-pixel text box, any width under 157
				// is raised to 157.
				if (Width < lblTitre.Width + txtGeneric.Width)
				{
					Width = lblTitre.Width + txtGeneric.Width;
				}
			}
			else if (Width < txtGeneric.Width)
			{
				Width = txtGeneric.Width;
			}
		}

		#endregion

		#region " Propriétés "

		[Obsolete("Utiliser TextEnabled à la place de Enabled.")]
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

		//read only

		[Browsable(true)]
		[Category("Apparence")]
		[DefaultValue(false)]
		[Bindable(true)]
		public bool ReadOnly
		{
			get
			{
				return txtGeneric.ReadOnly;
			}
			set
			{
				txtGeneric.ReadOnly = value;
			}
		}

		//textEnabled

		[Browsable(true)]
		[Category("Apparence")]
		[DefaultValue(true)]
		[Bindable(true)]
		public bool TextEnabled
		{
			get
			{
				return txtGeneric.Enabled;
			}
			set
			{
				txtGeneric.Enabled = value;
				// The new state reaches the inner text box only; the outer control's own Enabled
				// is not changed.
				MajControl();
			}
		}

		[Browsable(true)]
		[Category("Apparence")]
		[Bindable(true)]
		public System.Drawing.Color TextBackColor
		{
			get
			{
				return txtGeneric.StateCommon.Back.Color1;
			}
			set
			{
				txtGeneric.StateCommon.Back.Color1 = value;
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
				// The label may have just appeared or disappeared, so the width floor is checked
				// again against the new layout.
				OnResize(EventArgs.Empty);
			}
		}

		//label

		[Browsable(true)]
		[Category("Apparence")]
		[DefaultValue("Label")]
		[Bindable(true)]
		public string LabelText
		{
			get
			{
				return lblTitre.Text;
			}
			set
			{
				lblTitre.Text = value;
				MajControl();
				// The label text may have changed the label's width, so the width floor is checked
				// again.
				OnResize(EventArgs.Empty);
			}
		}

		//Multiline

		[Browsable(true)]
		[Category("Texte")]
		[DefaultValue(false)]
		[Bindable(true)]
		public bool Multiline
		{
			get
			{
				return txtGeneric.Multiline;
			}
			set
			{
				txtGeneric.Multiline = value;
			}
		}

		[Browsable(true)]
		[Category("Texte")]
		[DefaultValue(ScrollBars.None)]
		[Bindable(true)]
		public System.Windows.Forms.ScrollBars ScrollBars
		{
			get
			{
				return txtGeneric.ScrollBars;
			}
			set
			{
				txtGeneric.ScrollBars = value;
			}
		}

		/// <summary>
		/// Overrides Text so that binding and code work on the inner box's content; the outer
		/// control keeps no text of its own.
		/// </summary>
		[Browsable(true)]
		[Category("Texte")]
		[Bindable(true)]
		[DefaultValue("")]
		public override string Text
		{
			get
			{
				return txtGeneric.Text;
			}
			set
			{
				txtGeneric.Text = value;
			}
		}

		[Browsable(true)]
		[Category("Texte")]
		[Bindable(true)]
		[DefaultValue(HorizontalAlignment.Left)]
		public HorizontalAlignment TextAlign
		{
			get
			{
				return txtGeneric.TextAlign;
			}
			set
			{
				txtGeneric.TextAlign = value;
			}
		}

		[Browsable(true)]
		[Category("Texte")]
		[Bindable(true)]
		[DefaultValue(System.Int16.MaxValue)]
		public int MaxLength
		{
			get
			{
				return txtGeneric.MaxLength;
			}
			set
			{
				txtGeneric.MaxLength = value;
			}
		}

		[Browsable(true)]
		[Category("Texte")]
		[Bindable(true)]
		[DefaultValue(CharacterCasing.Normal)]
		public CharacterCasing CharacterCasing
		{
			get
			{
				return txtGeneric.CharacterCasing;
			}
			set
			{
				txtGeneric.CharacterCasing = value;
			}
		}
		#endregion

		#region " Méthodes "

		//mise à jour des contrôles enfants
		private void MajControl()
		{
			// When hidden, the label also loses its Left dock, so it no longer takes a strip and
			// the text box fills the whole width.
			if (_showLabel)
			{
				lblTitre.Dock = DockStyle.Left;
				lblTitre.Visible = true;
				txtGeneric.Dock = DockStyle.Fill;
			}
			else
			{
				lblTitre.Dock = DockStyle.None;
				lblTitre.Visible = false;
				txtGeneric.Dock = DockStyle.Fill;
			}
		}

		public new void SelectAll()
		{
			txtGeneric.SelectAll();
		}

		public new void Select(int startIndex, int length)
		{
			txtGeneric.Select(startIndex, length);
		}

		public new void Select()
		{
			txtGeneric.Select();
		}

		#endregion

		#region " Evenements "

		/// <summary>
		/// Each handler below passes the same event-args object to this control's On* method, so
		/// subscribers see this control as the sender.
		/// </summary>
		private void TxtGeneric_KeyDown(object sender, KeyEventArgs e)
		{
			OnKeyDown(e);
		}

		private void TxtGeneric_KeyPress(object sender, KeyPressEventArgs e)
		{
			OnKeyPress(e);
		}

		private void TxtGeneric_KeyUp(object sender, KeyEventArgs e)
		{
			OnKeyUp(e);
		}

		private void TxtGeneric_Enter(object sender, EventArgs e)
		{
			OnEnter(e);
		}

		private void TxtGeneric_GotFocus(object sender, EventArgs e)
		{
			OnGotFocus(e);
		}

		private void TxtGeneric_Leave(object sender, EventArgs e)
		{
			OnLeave(e);
		}

		private void TxtGeneric_LostFocus(object sender, EventArgs e)
		{
			OnLostFocus(e);
		}

		private void TxtGeneric_Resize(object sender, EventArgs e)
		{
			OnResize(e);
		}

		private void TxtGeneric_TextChanged(object sender, EventArgs e)
		{
			OnTextChanged(e);
		}

		private void TxtGeneric_Validated(object sender, EventArgs e)
		{
			OnValidated(e);
		}

		/// <summary>
		/// Passing the same CancelEventArgs means a subscriber that sets Cancel also cancels the
		/// inner text box's validation.
		/// </summary>
		private void TxtGeneric_Validating(object sender, CancelEventArgs e)
		{
			OnValidating(e);
		}

		#endregion

	}
}
