// Stand-in for the outside Renvaren.Drawing and Renvaren.UI enums that 004_RenvarenUIElements uses.
using System;

namespace Renvaren.Drawing
{
	/// <summary>Text and image alignment; bit flags, the named positions are their sums.</summary>
	[Flags]
	public enum Alignment
	{
		Default = 0,
		Left = 1,
		Right = 2,
		HCenter = 4,
		Top = 8,
		Bottom = 16,
		VCenter = 32,
		Below = 64,
		Center = HCenter,
		TopLeft = Top | Left,
		TopCenter = Top | HCenter,
		TopRight = Top | Right,
		MiddleLeft = VCenter | Left,
		MiddleCenter = VCenter | HCenter,
		MiddleRight = VCenter | Right,
		BottomLeft = Bottom | Left,
		BottomCenter = Bottom | HCenter,
		BottomRight = Bottom | Right,
		Near = MiddleLeft,
		LeftTop = TopLeft,
		LeftMiddle = MiddleLeft,
		LeftBottom = BottomLeft,
		LeftBelow = Below | Left,
		RightTop = TopRight,
		RightMiddle = MiddleRight,
		RightBottom = BottomRight,
		RightBelow = Below | Right,
	}

	/// <summary>Direction of a gradient fill.</summary>
	public enum FillDirection
	{
		Center = 0,
		Horizontal = 1,
		Vertical = 2,
		TopToBottom = 3,
	}

	/// <summary>Which corners of a rectangle are rounded.</summary>
	[Flags]
	public enum RoundedCornerStyles
	{
		None = 0,
		TopLeft = 1,
		TopRight = 2,
		BottomLeft = 4,
		BottomRight = 8,
		All = TopLeft | TopRight | BottomLeft | BottomRight,
		Default = All,
	}

	/// <summary>Image file formats for <see cref="ImageExtensions.SaveEx"/>.</summary>
	public enum ImageFormatEx
	{
		Png,
	}
}

namespace Renvaren.UI
{
	/// <summary>How a progress bar draws its bar.</summary>
	public enum ProgressBarBarStyle
	{
		Continuous,
		Blocks,
		ContinuousBlocks,
		MarqueeBlocks,
		MarqueeContinuous,
	}

	/// <summary>How a marquee progress bar moves.</summary>
	public enum ProgressBarMarqueeStyle
	{
		Move,
		MoveInside,
		Bounce,
		BounceInside,
	}
}
