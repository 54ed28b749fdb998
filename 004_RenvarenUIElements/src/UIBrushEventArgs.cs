/*
 * Immutable event data naming which BrushProperty changed; the shared All instance wraps
 * BrushProperty.All, so it can be reused instead of creating a new one.
 */
using System;

namespace Renvaren.UIElements
{
	public class UIBrushEventArgs : EventArgs
	{
		private BrushProperty m_property;

		public UIBrushEventArgs( BrushProperty type ) 
		{
			m_property = type;
		}

		public BrushProperty Property
		{
			get
			{
				return m_property;
			}
		}

		public static readonly UIBrushEventArgs All = new UIBrushEventArgs( BrushProperty.All );
	}
}
