/*
 * Declares theme plumbing: get and set accessor delegates over an untyped component, a style-name
 * contract with a change event, and internal enums for images, check box states and style flags.
 */
namespace Renvaren.UIElements.Themes
{
	using System;
	using System.Windows.Forms;
	using System.Xml.Serialization;

	using Renvaren.Drawing;

	public delegate object GetValueHandler(object component);
	public delegate void SetValueHandler(object component, object value);

	internal enum ResourceImagesName
	{
		RollerBkgnd, RollerGlass, Delete, ArrowRight, CheckBoxOn, CheckBoxOff, CheckBoxDisabled,
		/// <summary>
		/// Count comes last, so its value, 13, equals the number of image names before it.
		/// </summary>
		CheckBoxIndeterminated, RadioBoxOn, RadioBoxOff, RadioBoxDisabled, SwitchOn, SwitchOff, Count
	}
	public interface IStyleElement
	{
		string StyleName { get; set; }
		event EventHandler StyleNameChanged;
	}
	internal enum CheckBoxType
	{
		Checked, Unchecked, Disabled, Indeterminated,
		Count
	}

	[Flags]
	internal enum InternalStyleFlags : byte
	{
		HasUnknownStyles = 0x1,
		CustomProperty = 0x2,
		UpdateFromStyleValues = 0x4,
		Empty = 0x0
	}
}
