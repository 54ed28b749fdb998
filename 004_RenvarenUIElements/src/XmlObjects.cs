/*
 * A string-keyed table of named values whose values are disposed when it is emptied. Initialize
 * empties it first and then fills it with Transparent and a set of system colors, each stored
 * under its property name.
 */
using System;
using System.Collections.Generic;

namespace Renvaren.UIElements
{
	internal class XmlObjects : Dictionary<string, object>
	{
		/// <summary>
		/// Disposes every value that implements IDisposable, then removes all entries.
		/// </summary>
		public void ClearAndDispose()
		{
			foreach (object val in Values)
			{
				// System.Drawing.Color is a struct and does not implement IDisposable, so the
				// colors added below are skipped here.
				if (val is IDisposable)
					((IDisposable)val).Dispose();
			}
			Clear();
		}

		public void Initialize()
		{
			// Dictionary.Add throws ArgumentException on an existing key, so a second Initialize
			// would fail without this clear.
			ClearAndDispose();
			
			// colors
			Add("Transparent", System.Drawing.Color.Transparent);
			Add("ActiveBorder", System.Drawing.SystemColors.ActiveBorder);
			Add("ActiveCaption", System.Drawing.SystemColors.ActiveCaption);
			Add("ActiveCaptionText", System.Drawing.SystemColors.ActiveCaptionText);
			Add("AppWorkspace", System.Drawing.SystemColors.AppWorkspace);
			Add("ControlDark", System.Drawing.SystemColors.ControlDark);
			Add("ControlDarkDark", System.Drawing.SystemColors.ControlDarkDark);
			Add("ControlLight", System.Drawing.SystemColors.ControlLight);
			Add("ControlLightLight", System.Drawing.SystemColors.ControlLightLight);
			Add("ControlText", System.Drawing.SystemColors.ControlText);
			Add("Desktop", System.Drawing.SystemColors.Desktop);
			Add("GrayText", System.Drawing.SystemColors.GrayText);
			Add("Highlight", System.Drawing.SystemColors.Highlight);
			Add("HighlightText", System.Drawing.SystemColors.HighlightText);
			Add("HotTrack", System.Drawing.SystemColors.HotTrack);
			Add("InactiveBorder", System.Drawing.SystemColors.InactiveBorder);
			Add("InactiveCaption", System.Drawing.SystemColors.InactiveCaption);
			Add("InactiveCaptionText", System.Drawing.SystemColors.InactiveCaptionText);
			Add("Info", System.Drawing.SystemColors.Info);
			Add("InfoText", System.Drawing.SystemColors.InfoText);
			Add("Menu", System.Drawing.SystemColors.Menu);
			Add("MenuText", System.Drawing.SystemColors.MenuText);
			Add("ScrollBar", System.Drawing.SystemColors.ScrollBar);
			Add("WindowFrame", System.Drawing.SystemColors.WindowFrame);
		}
	}
}
