/*
 * Collects resource objects in a list created on the first Add, and on Dispose disposes those that
 * are IDisposable and drops the list.
 */
using System.Collections.Generic;
using System;

namespace Renvaren.UIElements
{
	public class UIResources : IDisposable
	{
		private List<object> m_imageLists;

		public UIResources()
		{
		}

		public void Dispose()
		{
			if (m_imageLists != null)
			{
				foreach (object il in m_imageLists)
				{
					if (il is System.IDisposable)
						(il as System.IDisposable).Dispose();
				}
				m_imageLists.Clear();
				m_imageLists = null;
			}
		}

		internal void Add(object img)
		{
			if (m_imageLists == null)
				m_imageLists = new List<object>();
			m_imageLists.Add(img);
		}
	}
}
