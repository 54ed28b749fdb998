/*
 * Provides a roller control that picks colors. It delegates lookup, selection, item templates and
 * box sizing to a ColorInterface in SimpleList mode, which is created while the style initializes.
 * Selection properties go through that interface together with the control's BindingManager. The
 * control accepts only ColorList data sources, gives its templates DPI scaling and theme defaults,
 * and raises a selection-changed event even when a click leaves the index unchanged.
 */
using System;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;


using Renvaren.UIElements.Themes;
using Renvaren.UIElements.Templates;

namespace Renvaren.UIElements
{
	public class UIColorRoller : UIRoller
	{
		private ColorInterface m_colorInterface = null;


		public UIColorRoller()
		{
			// Gives the control its own binding context so the BindingManager passed to
			// ColorInterface exists without a parent form.
			this.BindingContext = new BindingContext();
		}

		/// <summary>
		/// CreateDefaultDataTemplate returns null while m_colorInterface is null, so the interface
		/// is built before base style initialization. The LayoutUpdated flag is then set.
		/// </summary>
		protected override void OnInitializeStyle(UIStyle style, string styleName)
		{
			m_colorInterface = new ColorInterface(this, ColorPickerMode.SimpleList, ColorInterface.DefaultColorBoxSize);

			base.OnInitializeStyle(style, styleName);

			this.SetFlags(ElementInternalFlags.LayoutUpdated, true);
		}

		internal ColorInterface Interface
		{
			get { return this.m_colorInterface; }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual ColorObject SelectedColorObject
		{
			get { return m_colorInterface.GetSelectedColorObject(BindingManager); }
			// Only the Color of the given object is used. The row is then found by color, so the
			// first row with that color is selected.
			set { this.SelectColor(value.Color, true, 0); }
		}

		[XmlIgnore]
		public virtual Color SelectedColorValue
		{
			get { return m_colorInterface.GetSelectedColor(BindingManager); }
			set { this.SelectColor(value, true, 0); }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual string SelectedColorName
		{
			get 
			{ 
                ColorObject colObject =	this.SelectedColorObject;
				return colObject.ColorName != null ? colObject.ColorName : string.Empty;
			}
		}

		public void SelectColor(Color value, bool ensureVisible, int animationDelay)
		{
			m_colorInterface.SelectColor(BindingManager, value, ensureVisible, animationDelay);
		}

		#region Rendering and layouting propeties and methods

		public Size ColorBoxSize
		{
			get { return m_colorInterface.ColorBoxSize; }
			set
			{
				// The cached auto size is cleared before the change, because a new box size alters
				// the item dimensions.
				ResetAutoSizeValue();
				m_colorInterface.ColorBoxSize = value;
			}
		}
		/// <summary>
		/// Compares against the DPI-scaled default, because the static default is stored unscaled.
		/// </summary>
		protected bool ShouldSerializeColorBoxSize()
		{
			return ColorBoxSize != Constants.DPIScaleSize(ColorInterface.DefaultColorBoxSize.Width, ColorInterface.DefaultColorBoxSize.Height);
		}

		protected override UIControl CreateDefaultDataTemplate(UIListView.TemplateType type)
		{
			if (this.m_colorInterface != null)
			{
				UIControl template = null;
				if (type == UIListView.TemplateType.Normal)
					template = m_colorInterface.CreateDataTemplate();
				else
					template = m_colorInterface.CreateSelectedDataTemplate();

				// packet will be forwarded to container
				template.SetFlags(ElementInternalFlags.TransparentMouse, true);
				return template;
			}
			else
				return null;
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override object DataSource
		{
			get { return base.DataSource; }
			set
			{
				// Any non-ColorList value, including null, throws.
				if ((value is ColorList) == false)
					throw new ArgumentException("Data source must be ColorList type");

				base.DataSource = value;
			}
		}

		[DefaultValue(true)]
		public bool ShowColorName
		{
			get { return m_colorInterface.ShowColorName; }
			set
			{
				ResetAutoSizeValue();
				m_colorInterface.ShowColorName = value;
			}
		}

		/// <summary>
		/// Width is fixed at 150. Height follows the current theme's roller background image.
		/// </summary>
		protected internal override Size DefaultSize { get { return new Size( 150, UIThemeManager.CurrentTheme.RollerBkgnd.Size.Height ); } }

		#endregion

		#region Interface overrides

		/// <summary>
		/// Writes the field directly, bypassing the ColorBoxSize setter, so existing templates are
		/// not notified. For example, a factor of (2, 2) turns (30, 0) into (60, 0).
		/// </summary>
		protected override void ScaleElement(SizeF factor, BoundsSpecified specified)
		{
			if (specified != BoundsSpecified.None)
			{
				Size ss = m_colorInterface.ColorBoxSize;
				m_colorInterface.m_colorBoxSize = new Size((int)(ss.Width * factor.Width), (int)(ss.Height * factor.Height));

				SetFlags(ElementInternalFlags.LayoutUpdated, true);
			}
			base.ScaleElement(factor, specified);
		}

		/// <summary>
		/// Clicking the selected row can still change the chosen color inside a set. In that case
		/// the event is raised with equal old and new indices.
		/// </summary>
		protected internal override void OnClick(UIMouseEventArgs e)
		{
			int oldIdx = this.SelectedIndex;		// old selected index
			base.OnClick(e);
			int newIdx = this.SelectedIndex;		// new selected index
			if (oldIdx == newIdx)
			{	// because of set selected color set - we have to refresh it
				Invalidate(newIdx);
				if(this.ElementContainer != null){
					this.ElementContainer.Update();
				}
				this.OnSelectedIndexChanged(new SelectedIndexChangedEventArgs(newIdx, oldIdx, this.m_selectionAction));
			}
		}
		/// <summary>
		/// Header text uses the title font in dim gray. Both item templates get padding (1, 2),
		/// bottom-centered text and a 30 by 0 color box. Selected items draw black text and normal
		/// items draw dim gray text.
		/// </summary>
		internal override void SetDefaultAppearance(UIElementAppearance p, UIStyle style)
		{
			base.SetDefaultAppearance(p, style);
			UIText headtext = UIAppearance.GetText(p.Normal);
			headtext.Font = style.Colors.TitleFont;
			headtext.ForeColor = Color.DimGray;

			if (style != null)
			{
				//======= SelectedDataTemplate (item in item)	
				UIStyle rollerStyle = style.GetOrCreateElementStyle("SelectedDataTemplate");
				if (rollerStyle != null)
				{
					p = rollerStyle.UIBaseAppearance;
					rollerStyle.m_padding = new Thickness(1, 2);
					rollerStyle.m_textAlignment = Drawing.Alignment.BottomCenter;
					rollerStyle.Add("ColorBoxSize", new Size(30, 0));
					UIAppearance.SetForeColor(ref p.Normal, Color.Black);
				}
				//======= DataTemplate
				rollerStyle = style.GetOrCreateElementStyle("DataTemplate");
				if (rollerStyle != null)
				{
					p = rollerStyle.UIBaseAppearance;
					rollerStyle.m_padding = new Thickness(1, 2);
					rollerStyle.m_textAlignment = Drawing.Alignment.BottomCenter;
					rollerStyle.Add("ColorBoxSize", new Size(30, 0));
					UIAppearance.SetForeColor(ref p.Normal, Color.DimGray);
				}
			}
		}
		#endregion
	}
}
