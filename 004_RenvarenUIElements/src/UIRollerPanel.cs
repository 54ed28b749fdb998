/*
 * Arranges a row of UIRoller children side by side and pushes panel-level settings (scroll
 * friction, title visibility, colors and fonts, selection style, background brush, minimum cell
 * size, alignment) into each roller, both when a setting changes and when the nested collection
 * reports a newly added roller. Most changes set RearrangePanel and call Rearrange, which sizes
 * the panel through Measure: in AutoSize mode each roller keeps its desired width, otherwise the
 * content width is split among visible rollers while honoring their minimum widths. Mouse input is
 * routed to the roller under the press point until release, and Left, Right and Tab move focus
 * between rollers. Selection events from rollers are relayed, and SelectionChanged fires only when
 * the sender is the sole scrolling roller. IsValid, meaning at least one roller exists, gates most
 * propagation.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using Renvaren.UIElements.Themes;
using System.Xml.Serialization;

namespace Renvaren.UIElements
{
	public class UIRollerPanel : UIControl
	{
		/// <summary>
		/// Child layout changes trigger a rearrange and auto-size mode starts on; OnAutoSizeChanged
		/// runs while no rollers exist, so it only refreshes m_layoutRules.
		/// </summary>
		public UIRollerPanel()
		{
			SetFlags(ElementInternalFlags.RearrangeOnChildLayoutChanged | 
				ElementInternalFlags.AutoSizeMode | 
				ElementInternalFlags.ClipRoundedBounds, true);
			OnAutoSizeChanged();
		}
		
		/// <summary>
		/// The brush handler is detached so a brush that outlives the panel stops calling back into
		/// it; the font assigned through TitleFont is disposed here, so the panel owns that
		/// instance.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			m_isDisposed = true;
			if (disposing)
			{
				if (m_rollerBackground != null && m_rollerBackground.HasPropertyChangedEvent)
					m_rollerBackground.PropertyChanged -= new UIBrushEventHandler(this.OnRollerBackgroundChanged);
				if (m_titleFont != null)
				{
					m_titleFont.Dispose();
					m_titleFont = null;
				}
				if (m_rollers != null)
				{
					m_rollers.DisposeAndClear();
					m_rollers = null;
				}

				if (m_selection != null)
					m_selection = null;
				if (m_customRollerBkg != null)
				{
					m_customRollerBkg.Dispose();
					m_customRollerBkg = null;
				}
			}
			base.Dispose (disposing);
		}

		/// <summary>
		/// Rebuilt on every read and stored into m_layoutRules as a side effect, so
		/// OnAutoSizeChanged refreshes the field simply by reading it.
		/// </summary>
		public override LayoutBehaviorRules LayoutBehavior
		{
			get
			{
				m_layoutRules = LayoutBehaviorRules.RightShift | LayoutBehaviorRules.DownShift;
				if (AutoSize)
					m_layoutRules &= ~LayoutBehaviorRules.ResizeHorz;
				return m_layoutRules;
			}
		}

		/// <summary>
		/// Pushes AutoSize into every roller, and rearranges only when auto size is on and a
		/// rearrange is already pending.
		/// </summary>
		protected override void OnAutoSizeChanged()
		{
			m_layoutRules = LayoutBehavior;
			if (IsValid)
			{
				foreach (UIRoller roller in Rollers)
					roller.AutoSize = this.AutoSize;
				if (AutoSize  && HasFlags(ElementInternalFlags.RearrangePanel))
					Rearrange();
			}
		}
		#region *** Touch scroll friction ***

		private int m_touchScrollFriction = 10;

		/// <summary>
		/// Zero or negative values throw before any roller is touched, leaving the old value in
		/// place; rollers added later receive the stored value in OnRollerAdded.
		/// </summary>
		[DefaultValue(10)]
		public int TouchScrollFriction
		{
			get { return m_touchScrollFriction; }
			set
			{
				if (value <= 0)
					throw new ArgumentException("Value must be a positive number.");

				foreach (UIRoller roller in Rollers)
					roller.TouchScrollFriction = value;

				m_touchScrollFriction = value;
			}
		}
		#endregion
		#region ******* Titles *******
		private bool m_bShowRollerTitle = false;

		/// <summary>
		/// Title visibility changes roller height, so a Rearrange follows whenever rollers exist;
		/// the unchanged-value check avoids a needless relayout.
		/// </summary>
		public bool ShowRollerTitles
		{
			get{ return m_bShowRollerTitle;}
			set
			{
				if(m_bShowRollerTitle == value)return;
				m_bShowRollerTitle = value;
				if (IsValid)
				{
					foreach (UIRoller roller in Rollers)
						roller.ShowRollerTitles = m_bShowRollerTitle;
					Rearrange();
				}
			}
		}
		/// <summary>
		/// Only true is written, because false is the field's initial value.
		/// </summary>
		protected virtual bool ShouldSerializeShowRollerTitles()
		{ 
			return m_bShowRollerTitle;
		}
		#endregion
		#region ******* Title color *******
		private Color m_titleBackColor = Color.Transparent;

		/// <summary>
		/// Transparent marks "not set": the getter falls back to the first roller's title template,
		/// then to the theme. The setter maps Color.Empty to Transparent, so assigning Empty or
		/// Transparent returns the panel to the inherited color.
		/// </summary>
		public Color TitleBackColor
		{
			get
			{
				if (m_titleBackColor != Color.Transparent)
					return m_titleBackColor;

				if (IsValid)
					return Rollers[0].TitleTemplate.BackColor;
                
				return UIThemeManager.ThemeStyle.Roller.TitleBackColor;
			}
			set
			{
				if (value.IsEmpty)
					value = Color.Transparent;

				if (m_titleBackColor == value)
					return;

				m_titleBackColor = value;
				if (IsValid)
				{
					foreach (UIRoller roller in Rollers)
						roller.TitleTemplate.BackColor = m_titleBackColor;
					Invalidate();
				}
			}
		}
		/// <summary>
		/// Serialized only when an explicit color was set and it differs from the theme color.
		/// </summary>
		protected virtual bool ShouldSerializeTitleBackColor()
		{ 
			return m_titleBackColor != Color.Transparent &&
				m_titleBackColor != UIThemeManager.ThemeStyle.Roller.TitleBackColor;
		}
		private Color m_titleForeColor = Color.Transparent;

		/// <summary>
		/// Uses the same three-step fallback and Empty-to-Transparent mapping as TitleBackColor.
		/// </summary>
		public Color TitleForeColor
		{
			get
			{
				if (m_titleForeColor != Color.Transparent)
					return m_titleForeColor;

				if (IsValid)
					return Rollers[0].TitleTemplate.ForeColor;
               
				return UIThemeManager.ThemeStyle.Roller.TitleColor;
			}
			set
			{
				if (value.IsEmpty)
					value = Color.Transparent;

				if (m_titleForeColor == value)
					return;

				m_titleForeColor = value;
				if (IsValid)
				{
					foreach (UIRoller roller in Rollers)
						roller.TitleTemplate.ForeColor = m_titleForeColor;
					Invalidate();
				}
			}
		}
		protected virtual bool ShouldSerializeTitleForeColor()
		{ 
			return m_titleForeColor != Color.Transparent &&
				m_titleForeColor != UIThemeManager.ThemeStyle.Roller.TitleColor;
		}

		/// <summary>
		/// Recorded by OnForeColorChanged and applied to rollers added later, only when its alpha
		/// is nonzero.
		/// </summary>
		private Color m_rollerForeColor = Color.Transparent;

		#endregion
		#region ******* Title font *******
		private Font m_titleFont = null;

		/// <summary>
		/// Font comparison is by reference; size is recalculated only while titles are shown, since
		/// hidden titles don't affect roller size, and a single Rearrange runs after the loop.
		/// </summary>
		public Font TitleFont
		{
			get
			{
				if (m_titleFont != null)
					return m_titleFont;

				if (IsValid)
					return Rollers[0].TitleTemplate.Font;
	            
				return UIThemeManager.ThemeStyle.Roller.Title;
			}
			set
			{
				if (m_titleFont == value)
					return;
				m_titleFont = value;

				if (IsValid)
				{
					foreach (UIRoller roller in Rollers)
					{
						roller.TitleTemplate.Font = m_titleFont;
						if (m_bShowRollerTitle)
							roller.RecalculateSize(true);
					}
					if (m_bShowRollerTitle)
						Rearrange();
				}
			}
		}
		/// <summary>
		/// Null means inherited, so serialization needs an explicit font that is not the theme's
		/// title font instance.
		/// </summary>
		protected virtual bool ShouldSerializeTitleFont()
		{ 
			return m_titleFont != null && (m_titleFont != UIThemeManager.ThemeStyle.Roller.Title);
		}
		#endregion
		#region ******* Selection ********
		/// <summary>
		/// Holder for the selection style, created lazily by the SelectedForeColor and SelectedFont
		/// getters; rollers copy its values into their SelectedDataTemplate.
		/// </summary>
		private UIText m_selection;

		public Color SelectedForeColor
		{
			get
			{
				if (m_selection == null)
					m_selection = new UIText();
				return m_selection.ForeColor;
			}
			set
			{
				if (value.IsEmpty)
					value = Color.Transparent;

				// Reading the getter here creates m_selection when missing, so the assignment
				// below never dereferences null.
				if (this.SelectedForeColor == value)
					return;

				m_selection.ForeColor = value;
				if (IsValid)
				{
					foreach (UIRoller roller in Rollers)
						roller.SelectedDataTemplate.ForeColor = m_selection.ForeColor;
					Invalidate();
				}
			}
		}
		/// <summary>
		/// Calling the getter may create m_selection as a side effect.
		/// </summary>
		protected virtual bool ShouldSerializeSelectedForeColor()
		{ 
			return this.SelectedForeColor != Color.Transparent;
		}
		
		public Font SelectedFont
		{
			get
			{
				if (m_selection == null)
					m_selection = new UIText();
				return m_selection.Font;
			}
			set
			{
				// As with the color, reading the getter guarantees m_selection exists before the
				// assignment.
				if (this.SelectedFont == value)
					return;

				m_selection.Font = value;
				if (IsValid)
				{
					foreach (UIRoller roller in Rollers)
						roller.SelectedDataTemplate.Font = m_selection.Font;
					Invalidate();
				}
			}
		}
		/// <summary>
		/// True whenever any selection font has been assigned.
		/// </summary>
		protected virtual bool ShouldSerializeSelectedFont()
		{ 
			return m_selection != null && m_selection.Font != null;
		}
		/// <summary>
		/// Goes through the setter, so when rollers exist their SelectedDataTemplate font is
		/// cleared too.
		/// </summary>
		public virtual void ResetSelectedFont()
		{
			if (m_selection != null)
				this.SelectedFont = null;
		}
		#endregion
		#region ****** Text alignement *******

		/// <summary>
		/// Rollers receive the alignment only when HasFlags reports neither style flag; m_rollers
		/// is read directly so no collection is created here.
		/// </summary>
		[DefaultValue(Renvaren.Drawing.Alignment.TopLeft)]
		public override Renvaren.Drawing.Alignment TextAlignment
		{
			get
			{
				return base.TextAlignment;
			}
			set
			{
				base.TextAlignment = value;
				if ( !HasFlags(ElementInternalFlags.StyleInitialized | ElementInternalFlags.StyleApplying) &&  m_rollers != null)
					foreach (UIRoller r in m_rollers)
						r.TextAlignment = value;
			}
		}

		#endregion
		#region ******* Fonts *******

		/// <summary>
		/// Rollers are reset so they follow the panel again, and the color is kept for rollers
		/// added later.
		/// </summary>
		protected override void OnForeColorChanged()
		{
			Rollers.ResetForeColor();
			m_rollerForeColor = ForeColor;
        }

		/// <summary>
		/// Template fonts and automatic cell sizes are reset so cells are re-measured with the new
		/// font; the flags are set before the base call so the final Rearrange sees pending work.
		/// </summary>
		protected internal override void OnFontChanged(UIElement fontOwner, Font font)
		{
			foreach (UIRoller r in Rollers)
			{
				r.m_templates.ResetFont();
				r.ResetAutoCellSize(false);
			}
			SetFlags(ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds, true);
			base.OnFontChanged (fontOwner, font);
			Rearrange();
		}
		#endregion
		#region ******* Layout *******

		/// <summary>
		/// The theme's roller background image size, returned by DesiredSize when the panel has no
		/// container or no rollers.
		/// </summary>
		protected internal override Size DefaultSize
		{
			get
			{
				return UIThemeManager.CurrentTheme.RollerBkgnd.Size;
			}
		}

		/// <summary>
		/// Reads m_rollers directly so calling it on an empty panel does not create the collection.
		/// </summary>
		public void StopScroll()
		{
			if (m_rollers != null)
			{
				foreach (UIRoller roller in m_rollers)
					roller.StopScroll();
			}
		}

		/// <summary>
		/// Resizes produced by Rearrange's own SetSize are ignored to avoid recursion; otherwise a
		/// rearrange is marked and, without rollers, stays pending.
		/// </summary>
		protected override void OnResize(Size newCtrlSize)
		{
			if (HasFlags(ElementInternalFlags.IsRearranging))
				return;

			SetFlags(ElementInternalFlags.RearrangePanel, true);
			if (IsValid)
				Rearrange();
		}

		/// <summary>
		/// A roller is forced to reapply its layout when the panel is flagged or the roller has
		/// zero rows. Its widths plus borders and padding are compared to Width: rollers of 60 and
		/// 80 with BorderOffset 1 and Padding.Horizontal 4 give 140 + 2 + 4 = 146, so a panel 150
		/// wide is rearranged.
		/// </summary>
		protected internal override void OnLayoutUpdated()
		{
			if (m_rollers == null)
				return;

			int totalWidth = 0;
			bool bLayoutUpdated = HasFlags(ElementInternalFlags.LayoutUpdated);
			foreach (UIRoller roller in m_rollers)
			{
				if (bLayoutUpdated || roller.m_rows == 0)
					roller.SetFlags(ElementInternalFlags.LayoutUpdated, true);
				roller.ApplyLayoutChanges();
				totalWidth += roller.Width;
			}
			SetFlags(ElementInternalFlags.LayoutUpdated, false);
			totalWidth += 2 * BorderOffset + Padding.Horizontal;
			if (totalWidth != Width)
				SetFlags(ElementInternalFlags.RearrangePanel, true);
			if (HasFlags(ElementInternalFlags.RearrangePanel))
				Rearrange();
		}
		#endregion
		#region ****** event SelectionChanged *******

		/// <summary>
		/// Raised only from OnSelectedIndexChanged, after the index event, for a sender that passes
		/// IsOnlyActiveRoller.
		/// </summary>
		public event EventHandler SelectionChanged;
		protected virtual void OnSelectionChanged(EventArgs e)
		{
			if (SelectionChanged != null)
				SelectionChanged(this, e);
		}

		public event EventHandler SelectedIndexChanged;
		/// <summary>
		/// SelectedIndexChanged is relayed for every roller change once style is initialized, but
		/// SelectionChanged is skipped for a negative index. bSelChangeLocked stops re-entry when a
		/// handler changes another roller's selection; handler exceptions are swallowed so the lock
		/// is always released.
		/// </summary>
		protected virtual void OnSelectedIndexChanged(object sender, SelectedIndexChangedEventArgs e)
		{
			if (!HasFlags(ElementInternalFlags.StyleInitialized) || bSelChangeLocked)
				return;

			if(this.SelectedIndexChanged != null)
				this.SelectedIndexChanged (sender, e);

			if (sender is UIListView && ((UIListView)sender).SelectedIndex < 0)
				return;

			bSelChangeLocked = true;
			try
			{	
				if (IsOnlyActiveRoller(sender))
					OnSelectionChanged(e);
			}
			catch (Exception)
			{
			}
			bSelChangeLocked = false;
		}

		/// <summary>
		/// Relayed unconditionally, without the style or lock checks used for SelectedIndexChanged.
		/// </summary>
		public event SelectedIndexChangingEventHandler SelectedIndexChanging;
		protected virtual void OnSelectedIndexChanging(object sender, SelectedIndexChangingEventArgs e)
		{
			if(this.SelectedIndexChanging != null)
				this.SelectedIndexChanging (sender, e);
		}

		/// <summary>
		/// Trace with rollers A and B and sender A: A scrolling and B idle returns true; both
		/// scrolling fails on the second (nActive already 1); B alone scrolling fails on r !=
		/// sender. No roller scrolling also returns true, while a non-roller sender always returns
		/// false.
		/// </summary>
		internal bool IsOnlyActiveRoller(object sender)
		{
			if (sender is UIRoller)
			{
				int nActive = 0;
				foreach (UIRoller r in Rollers)
					if (r.IsScrolling)
						if (nActive++ > 0 || r != sender)
							return false;
				return true;
			}
			return false;
        }
		private bool bSelChangeLocked = false;

		#endregion
		#region ****** RollerBackground *******

		/// <summary>
		/// Panel-level brush; rollers get copies through NormalBackground.Copy rather than the
		/// instance itself.
		/// </summary>
		private UIBrush m_rollerBackground;
		private Renvaren.UIElements.Themes.RollerBkgnd m_customRollerBkg;

		/// <summary>
		/// The getter builds a brush from the theme background image and assigns it through the
		/// setter, so subscription and propagation happen on first read. Assigning null only
		/// detaches the old brush and leaves roller backgrounds unchanged.
		/// </summary>
		[XmlIgnore]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public UIBrush RollerBackground
		{
			get
			{
				if (m_rollerBackground == null)
				{
					UIBrush b = new UIBrush();
					UIThemeManager.CurrentTheme.RollerBkgnd.SetBrushImage(b, true);
					RollerBackground = b;
				}
				return m_rollerBackground;
			}
			set
			{
				if (m_rollerBackground == value)
					return;
				if (m_rollerBackground != null && m_rollerBackground.HasPropertyChangedEvent)
					m_rollerBackground.PropertyChanged -= new UIBrushEventHandler(this.OnRollerBackgroundChanged);
				m_rollerBackground = value;
				if (m_rollerBackground != null)
				{
					m_rollerBackground.SharedImage = true;
					m_rollerBackground.PropertyChanged += new UIBrushEventHandler(this.OnRollerBackgroundChanged);
					if (m_rollers != null && m_rollers.Count > 0)
						OnRollerBackgroundChanged(this, new UIBrushEventArgs(BrushProperty.All));

					for (int i = 0; i < Rollers.Count; i++)
						Rollers[i].NormalBackground.Copy(m_rollerBackground);
				}
			}
		}
		/// <summary>
		/// A roller whose base normal brush already equals the panel brush is left alone. An image
		/// brush, or any border thickness change, affects roller size, so the auto size is reset
		/// and the panel rearranged; otherwise a repaint suffices.
		/// </summary>
		protected virtual void OnRollerBackgroundChanged(object sender, UIBrushEventArgs e)
		{
			if (!this.IsValid)
				return;
			
			int newBorderWidth = m_rollerBackground.BorderThickness;
			bool bReloadImage = UIBrush.IsImageBrush(m_rollerBackground);
			foreach (UIRoller r in Rollers)
			{
				if (!m_rollerBackground.Equals(UIAppearance.GetBrush(r.m_baseAppearance.Normal)))
				{
					if (r.NormalBackground.BorderThickness != newBorderWidth)
						bReloadImage = true;
					r.NormalBackground.Copy(m_rollerBackground);
				}
			}
			if (bReloadImage)
			{
				ResetAutoSizeValue();
				Rearrange();
			}
			else				
				Invalidate();
		}
		#endregion
		#region ******* Cell sizes *******
		/// <summary>
		/// Stored even while no rollers exist; OnRollerAdded applies it to later rollers, and the
		/// setter recalculates every existing roller before one Rearrange.
		/// </summary>
		private Size m_cellMinimumSize = new Size(40,1);
		public Size CellMinimumSize
		{
			get
			{
				return m_cellMinimumSize;
			}
			set
			{
				m_cellMinimumSize = value;
				if (!IsValid)
					return;

				foreach (UIRoller r in Rollers)
				{
					Size sz = r.CellSize;
					r.CellMinimumSize = m_cellMinimumSize;
					r.RecalculateSize(true);
				}
				Rearrange();
			}
		}
		protected virtual bool ShouldSerializeCellMinimumSize()
		{
			return m_cellMinimumSize != Constants.DPIScaleSize(30,1);
		}
			#endregion
		#region ******* Size *******

		/// <summary>
		/// Only with a container and at least one roller: widths are summed and height taken from
		/// the first roller, e.g. widths 50 and 70 at height 120 give 120 x 120 plus padding.
		/// Redraw is suspended while each roller measures and restored to its previous state.
		/// </summary>
		public override Size DesiredSize
		{
			get
			{
				if (ElementContainer != null)
				{
					if (HasFlags(ElementInternalFlags.LayoutUpdated))
						UpdateLayout();			
                
					if (m_rollers != null && m_rollers.Count > 0)
					{
						Size size = Size.Empty;
						foreach (UIRoller roller in m_rollers)
						{
							bool suspDraw = roller.SuspendedRedraw;
							roller.SuspendedRedraw = true; 
							Size ctlSize = roller.DesiredSize;
							size.Width += ctlSize.Width;
							if (size.Height == 0)
								size.Height = ctlSize.Height;
							roller.SuspendedRedraw = suspDraw;
	                    }
						ValidateRollerBitmap(size.Height);
						return AddPadding(size);
					}
				}
				return DefaultSize;
			}
		}

		#endregion
		#region ******* Rearrange *******

		/// <summary>
		/// IsRearranging guards against re-entry from OnResize and child layout events; while
		/// layout is suspended the pending flags stay set. Exceptions are swallowed and both flags
		/// are cleared afterwards, so the guard cannot stick. The panel repaints only when SetSize
		/// reports a change.
		/// </summary>
		internal void Rearrange()
		{
			if (HasFlags(ElementInternalFlags.IsRearranging) ||IsLayoutSuspended) 
				return;
            
			bool bInvalidate = false;
			SetFlags(ElementInternalFlags.IsRearranging, true);
	
			try
			{
				int height = m_layout.VerticalAlignment == VAlignment.Stretch ? Height : m_layout.Height;
				ValidateRollerBitmap(height);

				// CreateGraphics needs an attached ElementContainer; without one the call fails
				// into the catch and nothing is resized.
				using (Graphics gx = this.ElementContainer.CreateGraphics())
				{
					Size sz = Measure(gx, new Size(1000, 1000));
					sz = AddPadding(sz);
					bInvalidate = SetSize (sz, true);
				}
			}
			catch (Exception)
			{}

			
			SetFlags(ElementInternalFlags.RearrangePanel | ElementInternalFlags.IsRearranging, false);
			if (bInvalidate)
				Invalidate();
		}

		private void ValidateRollerBitmap(int height)
		{
		}
		#endregion
		#region ****** Measure ******

		/// <summary>
		/// Without rollers, a fixed-size panel claims the whole available size and an auto-size
		/// panel claims none. In AutoSize mode rollers are placed left to right at their desired
		/// widths; otherwise the content width is distributed below and availableSize is replaced
		/// by ContentSize.
		/// </summary>
		protected internal override Size Measure(Graphics gx, Size availableSize)
		{
			if (!IsValid)
			{
				if (!AutoSize)
					return availableSize;
				return Size.Empty;
			}

			Size sz = Size.Empty;
			Point pos = Point.Empty;
			SetFlags(ElementInternalFlags.RearrangePanel, false);
			if (AutoSize)
			{
				foreach (UIRoller r in Rollers)
				{
					bool suspDraw = r.SuspendedRedraw;
					r.SuspendedRedraw = true;
					Size rsz = r.DesiredSize;
					r.SetRollerPosition (pos, rsz);
					pos.X += rsz.Width;
					sz.Height = rsz.Height;
					r.SuspendedRedraw = suspDraw;
				}
				sz.Height = Rollers[0].Height;
				sz.Width = pos.X;
				return sz;
			}
			int remainingSize;
			int totalNewWidth = 0;
			int totalMinWidth = 0;
			int totalMinWidthVariable = 0;
			int totalNewWidthVariable = 0;
			int cnt = Rollers.Count;
			RollerSizes[] rs = new RollerSizes[cnt];

			availableSize = ContentSize;
			sz = availableSize;
			cnt = 0;
			// Only visible rollers fill rs. A roller whose optimal width exceeds its minimum
			// counts toward the variable total by its optimal width, otherwise toward the fixed
			// total by its minimum.
			for (int i = 0; i < Rollers.Count; i++)
			{
				if (Rollers[i].ElementIsVisible )
				{
					rs[cnt] = new RollerSizes(Rollers[i]);
					totalMinWidth += rs[cnt].minWidth;
					if (rs[cnt].newWidth > rs[cnt].minWidth)
						totalNewWidthVariable += rs[cnt].newWidth;
					else
						totalMinWidthVariable += rs[cnt].minWidth;
					cnt++;
				}
			}
			remainingSize = availableSize.Width;
			totalNewWidth = totalNewWidthVariable +  totalMinWidthVariable;
			
			// With no visible rollers the total is zero and nothing is positioned.
			if (totalNewWidth > 0)
			{
				if (totalNewWidth != remainingSize )
				{
					if (totalMinWidth < remainingSize)
					{
						// Available 300, rollers (optimal 100, min 40) and (optimal 50, min 60):
						// total 160 grows by 300/160 = 1.875, so the first gets 187 and the last
						// takes the remaining 113. At available 120 only the variable part
						// shrinks: (120 - 60)/100 = 0.6, first 60, last 60.
						float factor = sz.Width > totalNewWidth ? (float)sz.Width/totalNewWidth : (float) (sz.Width - totalMinWidthVariable)/ (float)totalNewWidthVariable;
						for (int i = 0; i < cnt; ++i)
						{
							RollerSizes s = rs[i];
							int newSize = (int)(s.newWidth * factor);
							// The last roller takes whatever width remains, absorbing rounding so
							// the widths add up to the content width.
							if (i == cnt -1)
								rs[i].newWidth = remainingSize;
							else 
								rs[i].newWidth = (newSize > s.minWidth ? newSize : rs[i].minWidth);
							remainingSize -= rs[i].newWidth;
						} 
					}
					else
					{
						// The minimums alone don't fit, so they are scaled down: available 80
						// against minimums 40 and 60 gives factor 0.8, first 32, last 48.
						float factor =  (float) sz.Width/ (float)totalMinWidth;
						for (int i = 0; i < cnt; ++i)
						{
							if (i == cnt -1)
								rs[i].newWidth = remainingSize;
							else 
								rs[i].newWidth = (int)(rs[i].minWidth * factor); 
							remainingSize -= rs[i].newWidth;
						} 
					}
				}
				for (int i = 0; i < cnt; ++i)
				{
					RollerSizes s = rs[i];
					UIRoller r = s.e;
					Size rsz = r.SetCtrlWidth(s.newWidth);
					r.SetRollerPosition (pos, rsz);
					Rectangle rect = r.Bounds;
					// Moves pos.X to the roller's actual right edge, so the next roller starts
					// where Bounds ends rather than at the requested width.
					pos.X += rect.Right - pos.X;
				}
			} 
			sz.Height = Rollers[0].Height;
			return sz;
		}
		/// <summary>
		/// Snapshot of a roller's optimal and minimum width; newWidth is later overwritten with the
		/// width Measure assigns.
		/// </summary>
		struct RollerSizes
		{
			public RollerSizes (UIRoller r)
			{
				e = r;
				newWidth = e.GetOptimalWidth();
				minWidth = e.CellMinimumSize.Width;
			}
			public UIRoller e;
			public int minWidth;
			public int newWidth;
		}
		/// <summary>
		/// Rollers are scaled with the panel, and the cached auto size is marked invalid so it is
		/// measured again.
		/// </summary>
		internal override void Scale(SizeF includedFactor, SizeF excludedFactor)
		{
			base.Scale (includedFactor, excludedFactor);
			if (m_rollers != null)
				m_rollers.Scale(includedFactor, excludedFactor);
			SetFlags(ElementInternalFlags.ValidAutoSize, false);
		}
		protected override void ScaleElement(SizeF factor, System.Windows.Forms.BoundsSpecified specified)
		{
			base.ScaleElement (factor, specified);

		}
		#endregion
		#region ****** Paint ******

		/// <summary>
		/// When the clip lies strictly inside the content area and one roller with a solid fill
		/// covers it, only that roller is drawn and the panel background is skipped; otherwise the
		/// whole panel is painted.
		/// </summary>
		internal override void DrawElement(UIPaintEventArgs e, Point pos)
		{
			if (m_rollers != null)
			{
				Rectangle clip = e.Clip.Rectangle;
				Rectangle rc = ContentRectangle;
				Rectangle parentClip = Rectangle.Round(e.Graphics.ClipBounds);
				if (!parentClip.IsEmpty)
					clip.Intersect(parentClip);
				rc.Offset(pos.X, pos.Y);
				if (rc.Contains(clip) && rc != clip)
				{
					Point loc = pos;

					UIElement elem = FullBkgndElement(ref clip, ref loc);
					if (elem != null && elem != this)
					{
						elem.DrawElement(e, loc);
						return;
					}
				}
			}

			base.DrawElement (e, pos);
		}
		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{	
			if (m_rollers != null)
				m_rollers.Draw (e, rect);

		}

		/// <summary>
		/// Positions are converted to content origin. The first roller whose ContainClip succeeds
		/// decides the result: it is returned with location updated when its fill is solid, and
		/// null is returned otherwise.
		/// </summary>
		private UIElement FullBkgndElement(ref Rectangle clip, ref Point location)
		{
			if (m_rollers != null)
			{
				Point pos = ContentLocation;
				pos.Offset(location.X, location.Y);
				foreach (UIRoller roller in m_rollers)
				{
					if (roller.ContainClip(ref clip, ref pos))
					{
						if (roller.ActualDrawObjects.HasSolidFill)
						{
							location = pos;
							return roller;
						}

						return null;
					}
				}
			}
			return null;
		}
		#endregion
		#region ****** Mouse Events *******

		/// <summary>
		/// Captured on mouse down; receives move and up events, and is cleared on mouse up.
		/// </summary>
		private UIRoller m_activeRoller;

		/// <summary>
		/// The point is shifted into content coordinates and searched from the highest index down,
		/// skipping invisible rollers, so on overlap the later roller wins.
		/// </summary>
		private UIRoller GetRollerAtPoint(Point pt)
		{
			if (m_rollers != null)
			{
				Rectangle rc = ContentRectangle;
				if (rc.Contains(pt.X, pt.Y))
				{
					pt.X -= rc.Left;
					pt.Y -= rc.Top;
					for (int i = m_rollers.Count - 1; i >= 0; i--)
					{
						UIRoller roller = m_rollers[i];
						if (roller.ElementIsVisible && roller.Bounds.Contains(pt.X, pt.Y))
							return roller;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// The panel takes focus first; a hidden or disabled roller under the point counts as a
		/// miss, and the panel's own handling runs instead.
		/// </summary>
		protected override void OnMouseDown(UIMouseEventArgs e)
		{
			ElementContainer.SetFocusedElement(this);
			m_activeRoller = GetRollerAtPoint(e.Location);
			if (m_activeRoller != null && !m_activeRoller.IsEnabledVisible)
				m_activeRoller = null;
			if (m_activeRoller != null)
			{
				m_activeRoller.Focus();
				e.Set(m_activeRoller, true);
				m_activeRoller.ProcessMouseDown(e);
			}
			else
				base.OnMouseDown(e);
		}

		protected internal override void OnMouseMove(UIMouseEventArgs e)
		{
			if (m_activeRoller != null)
				m_activeRoller.OnMouseMove (e);
			else
				base.OnMouseMove (e);
		}

		protected internal override void OnMouseUp(UIMouseEventArgs e)
		{
			if (m_activeRoller != null)
				m_activeRoller.OnMouseUp (e);
			else
				base.OnMouseUp (e);
			// Cleared even when no roller was active, so the next press starts fresh.
			m_activeRoller = null;
		}

		#endregion
		#region ****** BindingContext *******

		private bool m_bBindingContextChanging;

		/// <summary>
		/// m_bBindingContextChanging blocks recursion if a roller's notification comes back to the
		/// panel; each non-null roller is told its parent's binding context changed.
		/// </summary>
		protected internal override void OnBindingContextChanged(EventArgs e)
		{
			if (m_bBindingContextChanging)
				return;

			m_bBindingContextChanging = true;

			base.OnBindingContextChanged (e);

			UIRollerCollection c = Rollers;
			if(c != null)
			{
				for(int i = 0; i < c.Count; i ++)
				{
					UIControl ctrl = c[i];
					if(ctrl != null)
					{
						ctrl.OnParentBindingContextChanged(e);
					}
				}
			}
			m_bBindingContextChanging = false;
		}

		#endregion
		#region ****** Keyboard Events ******

		/// <summary>
		/// Left moves focus back, Right and Tab forward. When no roller has focus, Left is ignored
		/// and the others focus roller 0. Moving past either end leaves the key unhandled: with
		/// three rollers, Right on index 2 gives 3 and falls through.
		/// </summary>
		protected override void OnKeyDown (System.Windows.Forms.KeyEventArgs e)
		{
			base.OnKeyDown (e);
			if (IsValid && !e.Handled &&
				(e.KeyCode == System.Windows.Forms.Keys.Left || 
				e.KeyCode == System.Windows.Forms.Keys.Right || 
				e.KeyCode == System.Windows.Forms.Keys.Tab))
			{
				UIElement fe = ElementContainer.FocusedElement;
				int k = e.KeyCode == System.Windows.Forms.Keys.Left ? -1 : 1;
				int index = 0;
				for (index = 0; index < m_rollers.Count; ++index)
					if (m_rollers[index] == fe) break;

				if (index == m_rollers.Count)
				{
					if (k < 0 ) return;
					index = 0;
				}
				else
				{
					index += k;
				}

				if (index >= 0 && index < m_rollers.Count)
				{
					m_rollers[index].Focus();
					e.Handled = true;
				}
			}
		}	
		public override bool SelectNextControl(UIElement ctl, bool forward, bool tabStopOnly, bool nested, bool wrap, bool allowOutsideControls)
		{
			return base.SelectNextControl (ctl, forward, tabStopOnly, nested, wrap, allowOutsideControls);
		}

		#endregion
		#region ******* Style *******

		/// <summary>
		/// Rollers get the theme after the panel's base handling.
		/// </summary>
		internal override void OnSetTheme(UITheme theme)
		{
			base.OnSetTheme (theme);

			foreach (UIRoller roller in this.Rollers)
				roller.OnSetTheme(theme);
		}

		internal override void ResetChildrenDrawObject(Renvaren.UIElements.Internals.DrawObjects.Flags flags)
		{
			foreach (UIRoller roller in this.Rollers)
				roller.ResetActualDrawObjects(flags);			
		}

		/// <summary>
		/// Alignment is set to TopLeft, matching the DefaultValue on TextAlignment.
		/// </summary>
		internal override void SetDefaultAppearance (UIElementAppearance p, UIStyle style)
		{
			UIText nrm = UIAppearance.GetText (ref p.Normal);
			nrm.Font = style.Colors.Roller.Text;
			nrm.ForeColor = Color.DimGray;
			this.TextAlignment = Renvaren.Drawing.Alignment.TopLeft; 
		}

		#endregion
		#region ******* Rollrs *******
		/// <summary>
		/// Invoked by the collection after insertion. Panel settings are copied into the new
		/// roller: friction, titles, alignment, and title and selection styles only when set. Its
		/// selection events are hooked, and it is scaled when the panel already is.
		/// </summary>
		protected internal virtual void OnRollerAdded(UIElementEventArgs e)
		{
			UIRoller r = null;
			if (e.Element is UIRoller)
			{
				ElementInternalFlags origFlags = GetFlags (ElementInternalFlags.Hidden | ElementInternalFlags.Disabled 
					| ElementInternalFlags.IsScaled | ElementInternalFlags.HideInPanel 
					| ElementInternalFlags.ParentDisabled | ElementInternalFlags.ParentHidden);
				r = e.Element as UIRoller;
				r.TouchScrollFriction = m_touchScrollFriction;
				r.ShowRollerTitles = this.ShowRollerTitles;
				r.TextAlignment = this.TextAlignment;
                UILabel t = r.TitleTemplate;
                if (m_titleFont != null)
					t.Font = m_titleFont;
				if (m_selection != null)
				{
					if (m_selection.ForeColor != Color.Transparent)
						if (!m_selection.ForeColor.IsEmpty)
							r.SelectedDataTemplate.ForeColor = m_selection.ForeColor;
					if (m_selection.Font != null)
						r.SelectedDataTemplate.Font = m_selection.Font;
				}

				// Transparent and Empty both have alpha 0, so unset panel colors never overwrite
				// the roller's own.
				if (m_rollerForeColor.A != 0)
					r.DataTemplate.ForeColor = m_rollerForeColor;
				if (m_titleForeColor.A != 0)
					t.ForeColor = m_titleForeColor;
				if (m_titleBackColor.A != 0)
					t.BackColor = m_titleBackColor;
				// Only a roller still at the default minimum is changed, so a minimum set on the
				// roller itself is kept.
				if (m_cellMinimumSize != UIBaseListView.DefaultMinCellSize && r.CellMinimumSize == UIBaseListView.DefaultMinCellSize)
					r.CellMinimumSize = m_cellMinimumSize;
				r.Font = null;

				r.AutoSize = this.AutoSize;
				if (m_rollerBackground != null && !m_rollerBackground.Equals(UIAppearance.GetBrush(r.m_baseAppearance.Normal)))
					r.NormalBackground.Copy(m_rollerBackground);
				r.SelectedIndexChanged += new SelectedIndexChangedEventHandler(OnSelectedIndexChanged);
				r.SelectedIndexChanging += new SelectedIndexChangingEventHandler(OnSelectedIndexChanging);
				if ((origFlags & ElementInternalFlags.IsScaled) != 0 && !r.HasFlags(ElementInternalFlags.IsScaled))
					r.Scale(Constants.ScaleFactor);
			}
			SetFlags(ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds, true);
			if (!IsLayoutSuspended)
				Rearrange();
        }
		/// <summary>
		/// Detaching with a new delegate works because delegates compare by target and method; the
		/// panel then relays out without the roller.
		/// </summary>
		protected internal virtual void OnRollerRemoved(UIElementEventArgs e)
		{
			UIRoller r = null;
			if (e.Element != null && e.Element is UIRoller)
			{
				r = e.Element as UIRoller;
				r.SelectedIndexChanged -= new SelectedIndexChangedEventHandler(OnSelectedIndexChanged);
				r.SelectedIndexChanging -= new SelectedIndexChangingEventHandler(OnSelectedIndexChanging);
			}
			SetFlags(ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds, true);
			if (!IsLayoutSuspended)
				Rearrange();
        }
		#endregion
		#region ******* Collections *******

		private UIRollerCollection m_rollers = null;

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public UIRollerCollection Rollers
		{
			// Created on first read, so this getter never returns null; IsValid reads the field
			// instead so it doesn't create the collection.
			get
			{
				if (m_rollers == null)
					m_rollers = new UIRollerCollection(this);
				return m_rollers;
			}
		}
		protected virtual bool ShouldSerializeRollers()
		{ 
			return true;
		}

		/// <summary>
		/// The base collection calls OnElementAdded and OnElementRemoved, which forward to the
		/// owner panel so each change re-propagates settings and relays out.
		/// </summary>
		public class UIRollerCollection : UIBaseElementCollection
		{
			public UIRollerCollection(UIRollerPanel owner):base((UIControl)owner){}
			#region Methods

			public int Add(UIRoller value)
			{
				return List.Add(value);
			}
			/// <summary>
			/// Adds UIRoller object wich cellSize and title
			/// </summary>
			/// <param name="value">UIRoller object</param>
			/// <param name="cellSize">size of one separate cell</param>
			/// <param name="title">roller title (in case of SetRollerTitle property is true)</param>
			/// <returns>index of a new object</returns>
			public int Add(UIRoller value, Size cellSize, string title)
			{
				// An empty cellSize keeps the roller's own cell size; the title is assigned even
				// when titles are hidden.
				if (!cellSize.IsEmpty)
					value.CellSize = cellSize;
				value.Title = title;
				return List.Add(value);
			}

			public void Insert(int index, UIRoller value)
			{
				List.Insert(index, value);
			}
			public void Remove(UIRoller value)
			{
				List.Remove(value);
			}
			#endregion

			#region Properties
			/// <summary>
			/// Out-of-range reads return null and out-of-range writes are ignored rather than
			/// throwing.
			/// </summary>
			public new UIRoller this[int index]
			{
				get
				{
					if(index >= 0 && index < List.Count)
					{
						return (UIRoller)this.InnerList[index];
					} 
					else
					{
						return null;
					}
				}
				set
				{
					if(index >= 0 && index < List.Count)
					{
						List[index] = value;
					} 
				}
			}
			#endregion

			internal override void OnElementAdded(UIElement e)
			{
				((UIRollerPanel)m_owner).OnRollerAdded(new UIElementEventArgs(e));
			}

			internal override void OnElementRemoved(UIElement e)
			{
				((UIRollerPanel)m_owner).OnRollerRemoved(new UIElementEventArgs(e));
			}
		}
		#endregion
		/// <summary>
		/// True only when at least one roller exists; it reads the field so asking does not create
		/// the collection.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsValid
		{
			get
			{ 
				return m_rollers != null && m_rollers.Count > 0;
			}
		}
		#region ****** GotFocus ******

		/// <summary>
		/// Focus is passed on to the first roller so keyboard navigation starts there.
		/// </summary>
		protected internal override void OnGotFocus()
		{
			base.OnGotFocus ();
			if (IsValid)
				m_rollers[0].Focus();
		}

		#endregion
	}
}
