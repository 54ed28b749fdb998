/*
 * Option item whose title is edited in place by a hidden text box used as its right control.
 * Selecting the item turns EditMode on, which copies the title into the box and shows it.
 * Deselecting turns it off, which pushes the box text back through the Text setter so the changing
 * and changed events fire, and then hides the box. While editing, Text reads the live box
 * contents, and a set password character makes the painted text a fixed mask.
 */
using System;
using System.ComponentModel;
using Renvaren.UIElements;
using System.Drawing;
using System.Xml.Serialization;
using Renvaren.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>
	/// This control displays text box as its right control. 
	/// </summary>
	public class OptionTextBox : OptionLabel
	{
		public OptionTextBox()
			: base()
		{
		}

        /// <summary>
        /// Gets or sets if option label is in edit mode
        /// </summary>
		[XmlIgnore]
		public bool EditMode
		{
			get
			{
				return (m_flags & InternalOptionItemFlags.EditMode) == InternalOptionItemFlags.EditMode;
			}
			set
			{
				if (this.EditMode != value)
				{
					UITextBox txt = (UITextBox)this.RightControl;

					// Edit mode is only entered on an enabled item. Otherwise the else branch runs
					// and commits any visible box text.
					if (value && this.Enabled)
					{
						m_flags |= InternalOptionItemFlags.EditMode;
						if (txt != null)
						{
							txt.SetFlags(ElementInternalFlags.Template,false);

							txt.Text = m_title;
							txt.SelectionStart = txt.Text.Length;
							txt.Multiline = this.WrapText;
							txt.Visible = true;
							txt.Focus();
						}
					}
					else
					{
						m_flags &= ~InternalOptionItemFlags.EditMode;
						if (txt != null && txt.ElementIsVisible)
						{
							// Committing through Text rather than writing m_title directly lets
							// ItemChanging handlers cancel or replace the edited value.
							this.Text = txt.Text;
                            txt.SetFlags(ElementInternalFlags.Template,true);

							txt.Visible = false;
							txt.Parent.Focus();
							if ((m_flags & InternalOptionItemFlags.WrapText) != 0)
							{
								UIOptionView owner = (UIOptionView)txt.Parent;
								if (owner != null)
								{
									// With wrapping text, the owning view recomputes item sizes,
									// and ReducedLayout is recorded when that recalculation
									// reports a change. The early return skips Invalidate.
									if (owner.RecalculateAutoSizes(this))
										m_flags |= InternalOptionItemFlags.ReducedLayout;
									return;
								}
							}
						}
					}
					Invalidate();
				}
			}
		}

        /// <summary>
        /// Gets rendered text
        /// </summary>
		internal override string DisplayText
		{
			get
			{
				UITextBox txt = (UITextBox)this.RightControl;
				if (txt != null && txt.PasswordChar != 0 && !String.IsNullOrEmpty(m_title))
					return new string(txt.PasswordChar, 6);
				return m_title;
			}
		}


        /// <summary>
        /// Gets or sets the text that is to be displayed
        /// </summary>
        [XmlIgnore]
		public override string Text
		{
			get
			{
				UITextBox txt = (UITextBox)this.RightControl;
				if (txt != null && this.EditMode)
					return txt.Text;
				return m_title != null ? m_title : string.Empty;
			}
			set
			{
				if (m_title != value)
				{
					//call the event
					UIOptionItemChangingEventArgs pTC = new UIOptionItemChangingEventArgs(this, m_title, value);
					// Handlers see the old and new values and may cancel or substitute NewValue.
					// After the assignment the text box is synced, and wrapping items refresh
					// their auto height instead of only repainting.
					this.OnItemChanging(pTC);

					//whether allow to set
					if (pTC.Cancel) return;

					value = (string)pTC.NewValue;
					m_title = value;

					UITextBox txt = (UITextBox)this.RightControl;
					if (txt != null)
						txt.Text = value;

					if ((m_flags & InternalOptionItemFlags.WrapText) != 0)
					{
						this.RefreshAutoHeight();
					}
					else
						this.Invalidate();

					//call the event
					this.OnItemChanged(new UIOptionActionEventArgs(this));
				}
			}
		}

        /// <summary>
        /// Gets text box element
        /// </summary>
		public UITextBox TextBoxElement
		{
			get
			{
				return (UITextBox)this.RightControl;
			}
		}

        /// <summary>
        /// Auxililary text displayed in case option label is not in edit mode and no text is provided
        /// </summary>
        [DefaultValue("")]
		[XmlAttribute()]
		public string DefaultText
		{
			get
			{
				UITextBox txt = (UITextBox)this.RightControl;
				if (txt != null)
					return txt.DefaultText;
				return null;
			}
			set
			{
				UITextBox txt = (UITextBox)this.RightControl;
				if (txt != null)
					txt.DefaultText = value;
			}
		}

        /// <summary>
        /// Gets or sets the char that is displayed instad of entered text - used for password boxes
        /// </summary>
        [DefaultValue('\0')]
        [XmlAttribute()]
        public char PasswordChar
        {
            get
            {
                UITextBox txt = (UITextBox)this.RightControl;
                return txt.PasswordChar;
            }
            set
            {
                UITextBox txt = (UITextBox)this.RightControl;
                txt.PasswordChar = value;
                this.Invalidate();
            }
        }


		/// <summary>
		/// Builds the hidden, borderless, transparent text box, which gets a white background with
		/// a dark gray border while focused. The negative margin equals border plus padding on each
		/// side, so the stretched box grows outward by that amount past the right-control area.
		/// </summary>
		protected override UIElement OnCreateElement()
		{
			UITextBox textBox = new UITextBox();
            textBox.Visible = false;
			textBox.BorderThickness = 0;
			textBox.Padding = new Thickness(2,0);
			textBox.BackColor = Color.Transparent;
			textBox.DefaultTextColor = Color.DarkGray;
			UIBrush brush = textBox.FocusedBackground;
			brush.BorderThickness = 1;
			brush.BackColor = Color.White;
			brush.BorderColor = Color.DarkGray;
			textBox.Multiline = false;
			textBox.EnableScroll = false;
			textBox.Font = null;

			int bthick = textBox.BorderThickness;
			Thickness pad = textBox.Padding;
			Thickness margin = new Thickness(-(bthick + pad.Left), -(bthick + pad.Top), -(bthick + pad.Right), -(bthick + pad.Bottom));
            textBox.Layout = new ElementLayout(HAlignment.Stretch, VAlignment.Stretch, margin, Size.Empty);
			return textBox;
		}


		/// <summary>
		/// Selection drives editing: selecting opens the box, and deselecting commits the text and
		/// closes it.
		/// </summary>
		protected internal override void OnSelectionChanged(bool bSelected)
		{
			this.EditMode = bSelected;
			return;
		}

        protected internal override void DrawRightControl(UIPaintEventArgs e, Rectangle rect, Point pos)
        {
            // The box is painted only while editing, or when the title is empty and default text
            // exists to show as a hint.
            if (this.EditMode || (String.IsNullOrEmpty(this.Text) && !String.IsNullOrEmpty(DefaultText)))
                base.DrawRightControl(e, rect, pos);
        }
	}
}
