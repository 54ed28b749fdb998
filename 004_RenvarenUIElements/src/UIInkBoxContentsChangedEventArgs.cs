/*
 * Immutable event data holding one UIInkBoxContentsChangedType value, set in the constructor and
 * exposed read-only through ChangedBy to tell handlers what caused the change.
 */
using System;

namespace Renvaren.UIElements
{
	public class UIInkBoxContentsChangedEventArgs : EventArgs
	{
		private UIInkBoxContentsChangedType m_contentsChangedType;

		/// <summary>
		/// Initializes a new instance of the UIInkBoxContentsChangedEventArgs class.
		/// </summary>
		public UIInkBoxContentsChangedEventArgs(UIInkBoxContentsChangedType contentsChangedType)
			: base()
		{
			this.m_contentsChangedType = contentsChangedType;
		}

		public UIInkBoxContentsChangedType ChangedBy
		{
			get
			{
				return this.m_contentsChangedType;
			}
		}
	}
}
