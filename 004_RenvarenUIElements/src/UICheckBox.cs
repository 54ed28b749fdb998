using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using Renvaren.Drawing;
using Renvaren.UIElements.Themes;

namespace Renvaren.UIElements
{
	#region Window element UICheckBox
	/// <summary>
	/// UICheckBox defines a control which can be checked or unchecked.
	/// </summary>
	/// <remarks>
	///	<para>
	/// A check box can be in three states, Checked, Unchecked, or Indeterminate.
	/// If the <see cref="UICheckBox.ThreeState" /> property is set to true, the control toggles between
	/// all three states when clicked. When set to false, the control toggles between Checked and Unchecked.
	/// If you set the <see cref="UICheckBox.CheckState"/> property to Indeterminate, its graphical element displays
	/// as the use of the <see cref="UICheckBox.IndeterminatedCheckBoxImage"/>.
	/// </para>
	/// <para>
	/// A UICheckBox is an unmanaged version of a standard check box control, which can display text or an image, 
	/// or both.  A UICheckBox that includes both text and image can display the text or image above, below, on the 
	/// left of, or on the right of the image. By default, UICheckBox center the image and leaves the text alignment 
	/// to the System Default value, which is the Left.  Use the <see cref="UICheckBox.CheckAlign"/> property to determine where the check layout.
	/// </para>
	/// </remarks>
	public class UICheckBox : UIButton
	{
		#region private members


		internal Bitmap[] m_bitmap;

		private bool m_ThreeState;


		private EventHandler checkStateChangedHandler;
		private EventHandler checkedChangedHandler;

		internal static Pen m_BoxPen;
		#endregion

		/// <summary>
		/// Creates a new instance of a UICheckBox.
		/// </summary>
		public UICheckBox()
			: this(null, null)
		{
			// The internal constructor already sets this flag; it is repeated here for the public
			// path.
			m_privateLabelFlags |= LabelInternalFlags.IsTwoStateButton;
		}

		internal Alignment m_boxAlignment = Alignment.RightTop;

		internal UICheckBox(Renvaren.UIElements.Themes.UIStyle style, string name)
			: base(style, name)
		{
			m_privateLabelFlags |= LabelInternalFlags.AutoCheck | LabelInternalFlags.IsTwoStateButton;

			m_layoutRules = LayoutBehaviorRules.Moveable;

			// Starts sharing the theme's icon array; SetBtnBitmap clones it before any write so
			// the theme's icons stay unchanged.
			m_bitmap = Renvaren.UIElements.Themes.UIThemeManager.CurrentTheme.CheckBoxBitmaps.StateIcons;
		}

		internal override ElementInternalFlags DefaultFlags()
		{
			return base.DefaultFlags() | ElementInternalFlags.AutoSizeMode;
		}

		/// <inheritdoc cref="UICheckBox.ShouldSerializeAutoCheck"/>
		protected override bool ShouldSerializeAutoCheck()
		{
			// Serialized only when AutoCheck is off, since on is the constructor default.
			return (m_privateLabelFlags & LabelInternalFlags.AutoCheck) == 0;
		}

		#region Properties
		/// <summary>
		/// Gets or sets the image that is displayed on a UICheckBox when its check state is Checked.
		/// </summary>
		/// <remarks>
		/// <para>
		/// Setting  this property will cause the <see cref="UICheckBox.ThemeSource"/> property to be set to null for this element.
		/// </para></remarks>
		public Bitmap CheckedBoxImage
		{
			get
			{
				// A missing icon is loaded from the theme only while the array is still shared;
				// once cloned, a null stays null. Slot 0 is Checked, 1 Unchecked, 2 Disabled, 3
				// Indeterminate.
				if (m_bitmap[0] == null && (m_privateLabelFlags & LabelInternalFlags.StateIconsCloned) == 0)
					UIThemeManager.CurrentTheme.LoadStateIconIfThemeSource(m_bitmap, this, CheckBoxType.Checked);
				return m_bitmap[0];
			}
			set
			{
				SetBtnBitmap(CheckBoxType.Checked, value);
			}
		}

		/// <inheritdoc cref="UICheckBox.ShouldSerializeCheckedBoxImage"/>
		protected virtual bool ShouldSerializeCheckedBoxImage()
		{
			return UIThemeManager.CurrentTheme.StateIconsEqual(CheckedBoxImage, this, CheckBoxType.Checked);
		}

		/// <summary>
		/// Sets the value of the <see cref="UICheckBox.CheckedBoxImage"/> property to its default value.
		/// </summary>
		public virtual void ResetCheckedBoxImage()
		{
			CheckedBoxImage = UIThemeManager.CurrentTheme.CheckBoxBitmaps.StateIcon(
				CheckBoxType.Checked);
		}

		/// <summary>
		/// Gets or sets the image that is displayed on a CheckBox when its check state is Unchecked.
		/// </summary>
		/// <remarks>
		/// <para>
		/// Setting  this property will cause the <see cref="UICheckBox.ThemeSource"/> property to be set to null for this element.
		/// </para>
		/// </remarks>
		public Bitmap UncheckedBoxImage
		{
			get
			{
				if (m_bitmap[1] == null && (m_privateLabelFlags & LabelInternalFlags.StateIconsCloned) == 0)
					UIThemeManager.CurrentTheme.LoadStateIconIfThemeSource(m_bitmap,
						this, CheckBoxType.Unchecked);
				return m_bitmap[1];
			}
			set
			{
				SetBtnBitmap(CheckBoxType.Unchecked, value);
			}
		}

		/// <inheritdoc cref="UICheckBox.ShouldSerializeUncheckedBoxImage"/>
		protected virtual bool ShouldSerializeUncheckedBoxImage()
		{
			return UIThemeManager.CurrentTheme.StateIconsEqual(UncheckedBoxImage, this, CheckBoxType.Unchecked);
		}

		/// <summary>
		/// Sets the value of the <see cref="UICheckBox.UncheckedBoxImage"/> property to its default value.
		/// </summary>
		public virtual void ResetUncheckedBoxImage()
		{
			UncheckedBoxImage = UIThemeManager.CurrentTheme.CheckBoxBitmaps.StateIcon(
				CheckBoxType.Unchecked);
		}

		/// <summary>
		/// Gets or sets the image that is displayed on a CheckBox when it is disabled.
		/// </summary>
		/// <remarks>
		/// <para>
		/// Setting  this property will cause the <see cref="UICheckBox.ThemeSource"/> property to be set to null for this element.
		/// </para></remarks>
		public Bitmap DisabledCheckBoxImage
		{
			get
			{
				if (m_bitmap[2] == null && (m_privateLabelFlags & LabelInternalFlags.StateIconsCloned) == 0)
					UIThemeManager.CurrentTheme.LoadStateIconIfThemeSource(m_bitmap,
						this, CheckBoxType.Disabled);
				return m_bitmap[2];
			}
			set
			{
				SetBtnBitmap(CheckBoxType.Disabled, value);
			}
		}

		/// <inheritdoc cref="UICheckBox.ShouldSerializeDisabledCheckBoxImage"/>
		protected virtual bool ShouldSerializeDisabledCheckBoxImage()
		{
			return UIThemeManager.CurrentTheme.StateIconsEqual(DisabledCheckBoxImage,
				this, CheckBoxType.Disabled);
		}

		/// <summary>
		/// Sets the DisabledCheckBoxImage property to its default value.
		/// </summary>
		public virtual void ResetDisabledCheckBoxImage()
		{
			DisabledCheckBoxImage = UIThemeManager.CurrentTheme.CheckBoxBitmaps.StateIcon(
				CheckBoxType.Disabled);
		}

		/// <summary>
		/// Gets or sets the image that is displayed on a CheckBox when its check state is Indeterminate.
		/// </summary>
		/// <remarks>
		/// <para>
		/// Setting  this property will cause the <see cref="UICheckBox.ThemeSource"/> property to be set to null for this element.
		/// </para>
		/// </remarks>
		public Bitmap IndeterminatedCheckBoxImage
		{
			get
			{
				if (m_bitmap[3] == null && (m_privateLabelFlags & LabelInternalFlags.StateIconsCloned) == 0)
					UIThemeManager.CurrentTheme.LoadStateIconIfThemeSource(m_bitmap,
						this, CheckBoxType.Indeterminated);
				return m_bitmap[3];
			}
			set
			{
				SetBtnBitmap(CheckBoxType.Indeterminated, value);
			}
		}
		/// <inheritdoc cref="UICheckBox.ShouldSerializeIndeterminatedCheckBoxImage"/>
		protected virtual bool ShouldSerializeIndeterminatedCheckBoxImage()
		{
			return UIThemeManager.CurrentTheme.StateIconsEqual(IndeterminatedCheckBoxImage,
				this, CheckBoxType.Indeterminated);
		}
		/// <summary>
		/// Sets the IndeterminatedCheckBoxImage property to its default value.
		/// </summary>
		public virtual void ResetIndeterminatedCheckBoxImage()
		{
			IndeterminatedCheckBoxImage = UIThemeManager.CurrentTheme.CheckBoxBitmaps.StateIcon(
				CheckBoxType.Indeterminated);
		}
		#endregion

		#region protected methods
		/// <inheritdoc cref="UICheckBox.DefaultSize"/>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		protected internal override Size DefaultSize
		{
			get { return new Size(100, 20); }
		}
		#endregion
		#region public methods
		/// <inheritdoc cref="UICheckBox.DesiredSize"/>
		public override Size DesiredSize
		{
			get
			{
				if (ElementContainer != null)
				{
					Size sz = DesiredContent(null);
					// The unchecked image sizes the box; without one a DPI-scaled 15-pixel square
					// is assumed, matching OnPaint.
					Bitmap img = m_bitmap != null ? UncheckedBoxImage : null;
					Size szCheckBox = img != null ? img.Size : new Size(Constants.DPIScaleX(15), Constants.DPIScaleX(15));

					switch (m_boxAlignment)
					{
						case Alignment.LeftBottom:
						case Alignment.LeftMiddle:
						case Alignment.RightBottom:
						case Alignment.RightMiddle:
						case Alignment.LeftTop:
						case Alignment.RightTop:
							// Side alignments add box width plus spacing; below alignments add its
							// height. Any other alignment adds nothing, but the box still sets the
							// minimum size.
							sz.Width += szCheckBox.Width + TextImageSpacing;
							break;
						case Alignment.RightBelow:
						case Alignment.LeftBelow:
							sz.Height += szCheckBox.Height;
							break;
					}

					if (sz.Width < szCheckBox.Width)
						sz.Width = szCheckBox.Width;
					if (sz.Height < szCheckBox.Height)
						sz.Height = szCheckBox.Height;

					return AddPadding(sz);
				}

				return DefaultSize;
			}
		}

        /// <summary>
		/// Gets or sets the alignment of the check box on the UICheckBox.
		/// </summary>
		/// <remarks>
		/// <para>
		/// CheckAlign is used to specify the orientation of the <see cref="UICheckBox"/> on the control, for example, 
		/// whether it is aligned vertically or horizontally or if it is rotated.
		/// </para>
		/// </remarks>
		public Alignment CheckAlign
		{
			get { return m_boxAlignment; }
			set
			{
				if (m_boxAlignment != value)
				{
					m_boxAlignment = value;
					Invalidate();
				}
			}
		}

		/// <inheritdoc cref="UICheckBox.ShouldSerializeCheckAlign"/>
		protected virtual bool ShouldSerializeCheckAlign()
		{
			return m_boxAlignment != Alignment.RightTop;
		}
		/// <summary>
		/// Gets or sets a value indicating whether UICheckBox is in the checked state.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool Checked
		{
			// Indeterminate also counts as checked, so Checked = true on an indeterminate box
			// changes nothing.
			get { return ((HasFlags(ElementInternalFlags.Pressed)) || HasFlags(LabelInternalFlags.Indeterminate)) ? true : false; }
			set 
			{
				if (Checked != value)
					CheckState = value ? CheckState.Checked : CheckState.Unchecked;
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the UICheckBox is in the checked, unchecked, or indeterminate state.
		/// </summary>
		/// <returns>One of the <see cref="Renvaren.UIElements.CheckState"/> values. The default value is Unchecked. </returns>
		/// <remarks>
		/// The <see cref="CheckState"/> property can be Unchecked, Checked, or Indeterminate.
		/// If the <see cref="CheckState"/> property is Unchecked or Checked, 
		/// then <see cref="Checked"/>, the graphical element of the control is set to the <see cref="UncheckedBoxImage"/> or <see cref="CheckedBoxImage"/>, respectively. 
		/// If <see cref="CheckState"/> is Indeterminate, then <see cref="Checked"/> is true and the graphical element of the control is set to the <see cref="IndeterminatedCheckBoxImage"/>. 
		/// </remarks>
		[DefaultValue(CheckState.Unchecked)]
		public CheckState CheckState
		{
			get
			{
				return ((HasFlags(ElementInternalFlags.Pressed)) ? CheckState.Checked :
					((HasFlags(LabelInternalFlags.Indeterminate)) ? CheckState.Indeterminate : CheckState.Unchecked));
			}
			set
			{
				if (value != CheckState)
				{
					// CheckedChanged fires only when Checked actually flips, e.g. not for Checked
					// to Indeterminate; CheckStateChanged fires on every change.
					bool bChk = Checked;
					SetFlags(ElementInternalFlags.Pressed, false);
					SetFlags(LabelInternalFlags.Indeterminate, false);
					if (value == CheckState.Checked)
						SetFlags(ElementInternalFlags.Pressed, true);
					else
						if (value == CheckState.Indeterminate)
							SetFlags(LabelInternalFlags.Indeterminate, true);

					if (bChk != Checked)
						OnCheckedChanged(EventArgs.Empty);
					OnCheckStateChanged(EventArgs.Empty);
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the UICheckBox can have three check states rather than two.
		/// </summary>
		/// <returns>true if the UICheckBox can display three states; otherwise, false. The default value is false.</returns>
		/// <remarks>
		/// <para>
		/// The tree states are Checked, Unchecked and Indeterminated.
		/// Indeterminate state is represented by different CheckBoxImage.
		/// When <see cref="Checked"/> is set, <see cref="CheckState"/> is Checked.When override,OnClick or PerformClick is called 
		/// <see cref="UICheckBox.ThreeState"/> is true and <see cref="CheckState"/> is Checked then CheckState is Indeterminated...
		/// </para>
		///	<para>
		/// An application can use the three states to show that a user has not made a choice. 
		/// For example, if a parent CheckBox contains child nodes that are CheckBoxes, the parent check box is displayed as indeterminate 
		/// until the user selects the child check boxes; at that point, the parent check box state changes to Checked or Unchecked (depending 
		/// on how many children are Checked).
		/// </para>
		/// </remarks>
		[DefaultValue(false)]
		public bool ThreeState
		{
			get
			{
				return m_ThreeState;
			}
			set
			{
				if (m_ThreeState != value)
				{
					m_ThreeState = value;
					// Leaving three-state mode turns Indeterminate into Checked so the box has no
					// state it cannot reach.
					if (value == false && CheckState == CheckState.Indeterminate)
						CheckState = CheckState.Checked;
				}
			}
		}


		#endregion

		#region events
		/// <summary>
		/// Occurs when the <see cref="CheckState"/> property changes.
		/// </summary>
		public event System.EventHandler CheckStateChanged
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { checkStateChangedHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { checkStateChangedHandler -= value; }
		}
		/// <summary>
		/// Occurs when the value of the <see cref="Checked"/> property changes.
		/// </summary>
		public event System.EventHandler CheckedChanged
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add { checkedChangedHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove { checkedChangedHandler -= value; }
		}
		#endregion

		/// <summary>
		/// Raises the <see cref="CheckStateChanged"/> event when <see cref="CheckState"/> changed.
		/// </summary>
		/// <param name="e">Event parameters</param>
		protected virtual void OnCheckStateChanged(EventArgs e)
		{
			if (checkStateChangedHandler != null)
				checkStateChangedHandler(this, e);
		}
		/// <summary>
		/// Raises the CheckChanged event.
		/// </summary>
		/// <param name="e">Event parameters</param>
		protected virtual void OnCheckedChanged(EventArgs e)
		{
			if (checkedChangedHandler != null)
				checkedChangedHandler(this, e);
		}

		private Bitmap StateBitmap
		{
			get
			{
				CheckState state = CheckState;
				// Indeterminate uses its own image whether or not the box is enabled.
				if (state == CheckState.Indeterminate)
					return IndeterminatedCheckBoxImage;

				if (Enabled)
				{
					if (state != CheckState.Checked)
						return UncheckedBoxImage;
					else
						return CheckedBoxImage;
				}
				else
				{
					// A disabled box shows the disabled image only when checked; unchecked keeps
					// the unchecked image.
					if (state != CheckState.Checked)
						return UncheckedBoxImage;
					else
						return DisabledCheckBoxImage;
				}
			}
		}
		/// <inheritdoc cref="UICheckBox.PerformCheck"/>
		protected override bool PerformCheck()
		{
			// Three-state cycle is Checked to Indeterminate to Unchecked to Checked. The return
			// reports whether the box ended in the Checked state.
			if (m_ThreeState == false)
				Checked = !Checked;
			else
				switch (CheckState)
				{
					case CheckState.Checked:
						CheckState = CheckState.Indeterminate;
						break;
					case CheckState.Indeterminate:
						CheckState = CheckState.Unchecked;
						break;
					case CheckState.Unchecked:
						CheckState = CheckState.Checked;
						break;
				}
			return IsPressed;
		}


		#region draw methods
		/// <inheritdoc cref="UICheckBox.OnPaint"/>
		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			Rectangle newRect = rect;
			// Without an image the box is drawn with lines at a DPI-scaled 15-pixel size.
			Bitmap bitmap = m_bitmap != null ? StateBitmap : null;
			Size size = Size.Empty;
			if (bitmap != null)
				size = bitmap.Size;
			else
				size.Width = size.Height = Constants.DPIScaleX(15);
			Point pnt = AlignmentToLocation(m_boxAlignment, rect, size, ref newRect);
			if (bitmap != null)
				ImageBrushProperties.DrawImage(e, bitmap, pnt);
			else
				DrawCheckBox(e.Graphics, pnt, size, CheckState, Enabled);


			OnDrawImageAndText(e, newRect, DisplayText, ImageToDraw);
		}

        public static void DrawCheckBox(Graphics g, Point pos, Size sz, CheckState state, bool bEnabled)
		{
            // One shared pen for all check boxes; its width is changed per call, so drawing is
            // meant for the UI thread only.
            if (m_BoxPen == null)
            {
                m_BoxPen = new Pen(Color.Black);
            }
			if (state == CheckState.Checked)
			{
				m_BoxPen.Width = 1;
				double mnoznikYDPI = (((double)g.DpiY) / 96);
				// The tick is thickened by repeating the two strokes one pixel lower each time,
				// e.g. 3 lines at 96 dpi and 7 at 192.
				int ii = (int)(3.5 * mnoznikYDPI);
				for (int i = 0; i < ii; i += 1)
				{
					g.DrawLine(m_BoxPen,
									pos.X + (int)(sz.Width / 5d),
									pos.Y + (int)(sz.Height / 2.7272 + i),
									pos.X + (int)(sz.Width / 2.5),
									pos.Y + (int)(sz.Height / 1.764 + i));
					g.DrawLine(m_BoxPen,
									pos.X + (int)(sz.Width / 2.307),
									pos.Y + (int)(sz.Height / 1.764 + i),
									pos.X + (int)(sz.Width / 1.3043),
									pos.Y + (int)(sz.Height / 4.285 + i));
				}
			}
			else
				if (state == CheckState.Indeterminate)
				{
					double mnoznikYDPI = (((double)g.DpiY) / 96);
					m_BoxPen.Width = (float)mnoznikYDPI;
					int i = 0;
					g.DrawLine(m_BoxPen,
									pos.X + (int)(sz.Width / 5d),
									pos.Y + (int)(sz.Height / 2.7272 + i),
									pos.X + (int)(sz.Width / 2.5),
									pos.Y + (int)(sz.Height / 1.764 + i));
					g.DrawLine(m_BoxPen,
									pos.X + (int)(sz.Width / 2.307),
									pos.Y + (int)(sz.Height / 1.764 + i),
									pos.X + (int)(sz.Width / 1.3043),
									pos.Y + (int)(sz.Height / 4.285 + i));

					// Indeterminate draws only the top and bottom tick edges, 3.5 lines apart, and
					// joins them with vertical end lines to give an outline.
					i = (int)(3.5 * mnoznikYDPI) - 1;
					g.DrawLine(m_BoxPen,
									pos.X + (int)(sz.Width / 5d),
									pos.Y + (int)(sz.Height / 2.7272 + i),
									pos.X + (int)(sz.Width / 2.5),
									pos.Y + (int)(sz.Height / 1.764 + i));
					g.DrawLine(m_BoxPen,
									pos.X + (int)(sz.Width / 2.307),
									pos.Y + (int)(sz.Height / 1.764 + i),
									pos.X + (int)(sz.Width / 1.3043),
									pos.Y + (int)(sz.Height / 4.285 + i));
					int b = (int)mnoznikYDPI - 1;
					g.DrawLine(m_BoxPen,
									pos.X + (int)(sz.Width / 5d),
									pos.Y + (int)(sz.Height / 2.7272 + b),
									pos.X + (int)(sz.Width / 5d),
									pos.Y + (int)(sz.Height / 2.7272 + i + b));

					g.DrawLine(m_BoxPen,
									pos.X + (int)(sz.Width / 1.3043),
									pos.Y + (int)(sz.Height / 5d + b),
									pos.X + (int)(sz.Width / 1.3043),
									pos.Y + (int)(sz.Height / 5d + i + b));
				}

			// The frame pen is one pixel per 96 dpi; the rectangle is shrunk by that width so the
			// border stays inside the box, e.g. 2 pixels at 192 dpi.
			m_BoxPen.Width = (float)(((double)g.DpiX) / 96);
			int ieee = (int)(m_BoxPen.Width - 1);
			g.DrawRectangle(m_BoxPen, pos.X, pos.Y + ieee,
													   sz.Width - ieee - (int)(m_BoxPen.Width),
													   sz.Height - ieee - (int)(m_BoxPen.Width));
		}

		#endregion

		void SetBtnBitmap(CheckBoxType type, Bitmap bmp)
		{
			// Setting the same bitmap again does nothing and does not clone.
			if (m_bitmap[(int)type] != bmp)
			{
				if ((m_privateLabelFlags & LabelInternalFlags.StateIconsCloned) == 0)
				{
					// The flag is set only when cloning returned an array, so a failed clone is
					// retried on the next set.
					m_bitmap = Renvaren.UIElements.Themes.UIThemeManager.CurrentTheme.CloneStateIcons(this);
					if (m_bitmap != null)
					{
						m_privateLabelFlags |= LabelInternalFlags.StateIconsCloned;
					}
				}
				m_bitmap[(int)type] = bmp;
				Invalidate();
			}
		}

		/// <inheritdoc cref="UICheckBox.SetDefaultAppearance"/>
		internal override void SetDefaultAppearance(UIElementAppearance p, Renvaren.UIElements.Themes.UIStyle style)
		{
			p.SetChecBoxApparence(style.Colors);
			TextAlignment = Alignment.RightTop;
			Padding = new Thickness(2);
		}

	}

	#endregion
}
