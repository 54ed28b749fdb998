/*
 * Event data naming the text property that changed; All is one shared instance for reporting every
 * property.
 */
using System;

namespace Renvaren.UIElements
{
    public class UITextEventArgs : EventArgs
    {
        private TextProperty m_property;

        public UITextEventArgs(TextProperty type)
        {
            m_property = type;
        }

        public TextProperty Property
        {
            get { return m_property; }
        }

        public static readonly UITextEventArgs All = new UITextEventArgs(TextProperty.All);
    }

}
