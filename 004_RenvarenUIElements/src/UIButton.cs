using System;
using System.Windows.Forms;
using System.Drawing;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Renvaren.UIElements
{
#if INCLUDE_RENVAREN_XML
	[ResourceDescription(StringId.ID_UIButton)]
#endif
	public class UIButton : UILabel
	{
		private static bool bOldCheck;
		private int m_pressedContentOffset = Constants.DPIScaleX(1);

		public UIButton()
			: base(null, null)
		{
		}
		internal UIButton(Renvaren.UIElements.Themes.UIStyle style, string name)
			: base(style, name)
		{
            m_layoutRules = LayoutBehaviorRules.MoveableAndSizeable;
		}
		internal override ElementInternalFlags DefaultFlags()
		{
			return ElementInternalFlags.IsFocusable | ElementInternalFlags.ClipContent | ElementInternalFlags.IsTabStop;
		}
		protected internal override System.Drawing.Size DefaultSize
		{
			get
			{
				return new System.Drawing.Size(80,20);
			}
		}

#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_PressedBackground)]
#endif
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[XmlIgnore]
        public UIBrush PressedBackground
		{
			get
			{
				return GetClonedBackground(m_baseAppearance.Pressed, ElementState.Pressed);
			}
		}
        protected virtual bool ShouldSerializePressedBackground()
		{
			return m_baseAppearance.ShouldSerializeBrush(ElementState.Pressed);
		}

        public void ResetPressedBackground()
		{
			ResetBackground(ElementState.Pressed);
		}

#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_PressedText)]
#endif
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[XmlIgnore]
		public UIText PressedText
		{
			get
			{
				return GetClonedText(m_baseAppearance.Pressed, ElementState.Pressed);
			}
			set
			{
				SetClonedText(ElementState.Pressed, value);
			}
		}
		protected virtual bool ShouldSerializePressedText()
		{
			return m_baseAppearance.TextChanged(ElementState.Pressed);
		}
		public void ResetPressedText()
		{
			if (PressedText != null)
				PressedText.Reset();
		}


#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_PressedImage)]
#endif
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[XmlIgnore]
		public UIIcon PressedImage
		{
			get
			{
				return GetUIIcon(ElementState.Pressed); 
			}
		}
		protected virtual bool ShouldSerializePressedImage()
		{
			if (m_stateImages == null)
				return false;
			return m_stateImages.ShouldSerializeIcon(ElementState.Pressed);
		}
		public void ResetPressedImage()
		{
			if (m_stateImages != null)
				m_stateImages.ResetIcon(ElementState.Pressed, new System.EventHandler(OnStateIconPropertyChanged));
		}


#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_IsPressed)]
#endif
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsPressed
		{
			get
			{
				return HasFlags(ElementInternalFlags.Pressed);
			}
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_Check)]
#endif
		[XmlIgnore]
		public bool Check
		{
			set
			{
				if (SetFlags(ElementInternalFlags.Pressed, value))
				{
					ResetActualDrawObjects(Internals.DrawObjects.Flags.DrawChanged);
					Invalidate();
				}
			}
		}
#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_AutoCheck)]
#endif
        public bool AutoCheck
        {
            get
            { 
                return HasFlags(LabelInternalFlags.AutoCheck); 
            }
            set
            {
                if (SetFlags(LabelInternalFlags.AutoCheck, value))
                    Invalidate();
            }
        }
        protected virtual bool ShouldSerializeAutoCheck()
        {
            return !((this.m_privateLabelFlags & LabelInternalFlags.AutoCheck) == 0);
        }

#if INCLUDE_RENVAREN_XML
		[Description(StringId.ID_PressedContentOffset)]
#endif
		[XmlIgnore]
		public int PressedContentOffset
		{
			get
			{
				return m_pressedContentOffset;
			}
			set
			{
				m_pressedContentOffset = value;
			}
		}
		protected virtual bool PerformCheck()
		{
			Check = !IsPressed;
			return IsPressed;
		}
		public virtual void PerformClick()
		{
			if (Visible && Enabled)
			{
				if (ElementContainer != null)
				{
					UIControl focusedControl = ElementContainer.FocusedElement as UIControl;
					if (focusedControl != null && focusedControl.DoValidation() == false)
						return;
				}
				OnClick(new UIMouseEventArgs(this));
			}
		}
		
		protected override void OnPaint(UIPaintEventArgs e, System.Drawing.Rectangle rect)
		{
			if (IsPressed)
			{
				rect.X += m_pressedContentOffset;
				rect.Y += m_pressedContentOffset;
			}
            OnDrawImageAndText(e, rect, DisplayText, ImageToDraw);
		}

		protected override void OnMouseDown(UIMouseEventArgs e)
		{
			bOldCheck = IsPressed;
			if (!AutoCheck && (m_privateLabelFlags & LabelInternalFlags.IsTwoStateButton) != LabelInternalFlags.IsTwoStateButton)
				Check = !bOldCheck;
			base.OnMouseDown(e);
		}

		protected internal override void OnMouseUp(UIMouseEventArgs e)
		{
			if (e.UpEventCanceled)
				Check = bOldCheck;
			else if (!AutoCheck) //Button is not auto check
			{
				if ((m_privateLabelFlags & LabelInternalFlags.IsTwoStateButton) != LabelInternalFlags.IsTwoStateButton)
					Check = bOldCheck;
			}
			else
				PerformCheck();
			base.OnMouseUp(e);
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			if (e.Handled)
				return;
			switch (e.KeyCode)
			{
				case Keys.Return:
				case Keys.Space:
					if (!AutoCheck)
						Check = true;
					e.Handled = true;
					break;
			}
		}

		protected override void OnKeyUp(KeyEventArgs e)
		{
			base.OnKeyUp(e);
			if (e.Handled)
				return;
			switch (e.KeyCode)
			{
				case Keys.Return:
				case Keys.Space:
					if (!AutoCheck)
						Check = false;
					else
						PerformCheck();
					PerformClick();
					e.Handled = true;
					break;
			}
		}

		protected override void OnReadXml(UIReader reader)
		{
			string v;
			v = reader["PressedContentOffset"];
			if (v != null)
				m_pressedContentOffset = System.Convert.ToInt32(v);

			base.OnReadXml(reader);
		}
		protected override void OnWriteXml(UIWriter writer)
		{
			if (m_pressedContentOffset != Constants.DPIScaleX(1))
				writer.WriteUnscaledX("PressedContentOffset", m_pressedContentOffset);
			base.OnWriteXml(writer);
		}
		
        internal override void SetDefaultAppearance(UIElementAppearance p, Renvaren.UIElements.Themes.UIStyle style)
		{
            p.SetButtonApparence(style.Colors, 1);
            if (style.Colors.RoundCornerRadius >= 0)
				m_roundedCornerRadius = (short)style.Colors.RoundCornerRadius;
			m_textAlignment = Renvaren.Drawing.Alignment.MiddleCenter;
		}
	}
}
