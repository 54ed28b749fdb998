using System;
using System.ComponentModel;
using Renvaren.Drawing;
using System.Xml.Serialization;
using System.Drawing.Design;
using System.Windows.Forms;

namespace Renvaren.UIElements.Themes
{
	/// <summary>
	/// Maps styled property to component property
	/// </summary>
	public class UIStyledProperty
	{
		GetValueHandler m_getHandler;
		SetValueHandler m_setHandler;

		/// <summary>
		/// Initialize new instance of UIStyledProperty 
		/// </summary>
		public UIStyledProperty()
		{
			// Handlers stay null, so GetValue returns null and SetValue does nothing until a
			// subclass overrides them.
			this.m_getHandler = null;
			this.m_setHandler = null;
		}

		/// <summary>
		/// Initialize new instance of UIStyledProperty 
		/// </summary>
		/// <param name="setHandler">Callback to set property value</param>
		public UIStyledProperty(SetValueHandler setHandler)
			: this(null, setHandler) { }

		/// <summary>
		/// Initialize new instance of UIStyledProperty 
		/// </summary>
		/// <param name="getHandler">Callback to get property value</param>
		/// <param name="setHandler">Callback to set property value</param>
		public UIStyledProperty(GetValueHandler getHandler, SetValueHandler setHandler)
		{
			this.m_getHandler = getHandler;
			this.m_setHandler = setHandler;
		}

		/// <summary>
		/// Gets value of styled property
		/// </summary>
		/// <param name="component">Object containing the property value</param>
		/// <param name="pd">Additional information about component(can be null)</param>
		/// <returns>Value of styled property</returns>
		public virtual object GetValue(object component, PropertyDescriptor pd)
		{
			// A property with no get handler always reads as null, whatever the component's value
			// is.
			if (this.m_getHandler != null)
				return this.m_getHandler(component);

			return null;
		}

		/// <summary>
		/// Sets property value
		/// </summary>
		/// <param name="component">Object containing the property value</param>
		/// <param name="value">New value of property</param>
		/// <param name="pd">Additional information about component(can be null)</param>
		public virtual void SetValue(object component, object value, PropertyDescriptor pd)
		{
			if (this.m_setHandler != null)
				this.m_setHandler(component, value);
		}

		/// <summary>
		/// Indicates if property descriptor is required for Set/Get methods
		/// </summary>
		public virtual bool RequirePropertyDescriptor
		{
			// Handler-based properties work on the component alone and need no PropertyDescriptor.
			get { return false; }
		}

		/// <summary>
		/// Indicates if style property has handler to set value
		/// </summary>
		internal bool HasSetHandler
		{
			get { return (m_setHandler != null); }
		}
	}

	/// <summary>
	/// <para>This type supports the .NET CF infrastructure and is not intended to be used directly from your code</para>
	/// Used style property as default to get/set value.
	/// </summary>
	public class UISDefaultStyledProperty : UIStyledProperty
	{
		/// <summary>
		/// Initialize new instance of UISDefaultStyledProperty
		/// </summary>
		public UISDefaultStyledProperty()
		{
		}

		/// <summary>
		/// <para>This member overrides </para>
		/// <see cref="Renvaren.UIElements.Themes.UIStyledProperty.GetValue"/>.
		/// </summary>
		public override object GetValue(object component, PropertyDescriptor pd)
		{
			// Without a descriptor there is nothing to reflect on, so the result is null and a set
			// is dropped silently.
			if (pd != null)
				return pd.GetValue(component);			
			return null;
		}

		/// <summary>
		/// <para>This member overrides </para>
		/// <see cref="Renvaren.UIElements.Themes.UIStyledProperty.SetValue"/>.
		/// </summary>
		public override void SetValue(object component, object value, PropertyDescriptor pd)
		{
			if (pd == null)
				return;
			// A read-only brush property (e.g. SelectedIndicator) takes a copy of the style's brush.
			UIBrush brush = pd.IsReadOnly ? pd.GetValue(component) as UIBrush : null;
			if (brush != null && value is UIBrush)
				brush.Copy((UIBrush)value);
			else
				pd.SetValue(component, value);
		}

		/// <summary>
		/// <para>This member overrides </para>
		/// <see cref="Renvaren.UIElements.Themes.UIStyledProperty.RequirePropertyDescriptor"/>.
		/// </summary>
		public override bool RequirePropertyDescriptor
		{
			// Callers must pass a PropertyDescriptor; this class reads and writes only through it.
			get { return true; }
		}
	}

}
