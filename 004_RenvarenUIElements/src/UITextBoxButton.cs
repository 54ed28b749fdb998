/*
 * Provides a small button that cannot take focus, 16 by 16 by default and vertically centered, and
 * that sits at the left or right edge of its text box. It carries a TextBoxAction and a visibility
 * mode, and changing that mode raises the visible-changed notification.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using Renvaren.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>
	/// UITextBoxButton implements functionality of ClearButton and ViewButton.
	/// </summary>
	[DesignTimeVisible(false)]
	public class UITextBoxButton : Renvaren.UIElements.UIButton
	{
        private TextBoxAction m_action;
		private HAlignment m_prevHorizontalAlignment = HAlignment.Center;
		private UITextBoxButtonVisibleMode m_visibleMode = UITextBoxButtonVisibleMode.Always;

		public UITextBoxButton()
		{
			this.IsFocusable = false;
			this.VerticalAlignment = VAlignment.Center;
			this.HorizontalAlignment = HAlignment.Left;
			m_prevHorizontalAlignment = this.HorizontalAlignment;
		}

        protected internal override Size DefaultSize
        {
            get
            {
                return new Size(16, 16);
            }
        }

		protected override void OnLayoutChanged(EventArgs arg)
		{
			// Setting Center or Stretch moves the button to the opposite side instead: Left goes
			// to Right and Right goes to Left, while Left and Right themselves are kept.
			// m_prevHorizontalAlignment is set first, so if assigning HorizontalAlignment raises
			// OnLayoutChanged again, the values already match and this branch is skipped.
			if (m_prevHorizontalAlignment != HorizontalAlignment)
			{ // workaround to optimize deisgner
				HAlignment calulcatedAlignment = this.HorizontalAlignment;

				if ((m_prevHorizontalAlignment == HAlignment.Left) &&
					((HorizontalAlignment == HAlignment.Stretch) ||
					 (HorizontalAlignment == HAlignment.Center)))
				{
					calulcatedAlignment = HAlignment.Right;
				}

				if ((m_prevHorizontalAlignment == HAlignment.Right) &&
					((HorizontalAlignment == HAlignment.Stretch) ||
					 (HorizontalAlignment == HAlignment.Center)))
				{
					calulcatedAlignment = HAlignment.Left;
				}

				m_prevHorizontalAlignment = calulcatedAlignment;
				HorizontalAlignment = calulcatedAlignment;
			}
			base.OnLayoutChanged(arg);
		}
		
		public TextBoxAction Action
		{
			get { return m_action; }
			set 
			{
				m_action = value;
			}
		}

		public UITextBoxButtonVisibleMode VisibleMode
		{
			get { return m_visibleMode; }
			set
			{
				if (m_visibleMode != value)
				{
					m_visibleMode = value;

					// Notifies visibility handlers even though Visible itself did not change.
					OnVisibleChanged(EventArgs.Empty);
				}
			}
		}


        protected virtual bool ShouldSerializeVisibleMode()
        {
            return !(VisibleMode == UITextBoxButtonVisibleMode.Always);
        }
        public virtual void ResetVisibleMode()
        {
            this.VisibleMode = UITextBoxButtonVisibleMode.Always;
        }


	}
}
