using System;

namespace Renvaren.UIElements
{
	/// <summary>State and behaviour bits of an element; the low bits are the ones saved to XML.</summary>
	[Flags]
	internal enum ElementInternalFlags : uint
	{
		Hidden = 0x1,
		Disabled = 0x2,
		IsFocusable = 0x4,
		IsTabStop = 0x8,
		TransparentMouse = 0x10,
		AutoSizeMode = 0x20,
		ClipContent = 0x40,
		ClipRoundedBounds = 0x80,
		RearrangeOnChildLayoutChanged = 0x100,
		SaveBackground = 0x200,
		CanInvalidateTemplate = 0x400,
		SerializableMask = 0x7FF,

		ParentHidden = 0x800,
		HideInPanel = 0x1000,
		ParentDisabled = 0x2000,
		Pressed = 0x4000,
		Template = 0x8000,
		PasiveTemplate = 0x10000,
		AppearanceCloned = 0x20000,
		StyleInitialized = 0x40000,
		StyleApplying = 0x80000,
		LayoutUpdated = 0x100000,
		RecalculateBounds = 0x200000,
		RearrangePanel = 0x400000,
		IsRearranging = 0x800000,
		ValidAutoSize = 0x1000000,
		IsScaled = 0x2000000,
		AbsoluteBounds = 0x4000000,
		RedrawSuspended = 0x8000000,
		LockOnResized = 0x10000000,
		IsScrolling = 0x20000000,
		IsAnimating = 0x40000000,

		HiddenMask = Hidden | ParentHidden | HideInPanel,
		DisabledMask = Disabled | ParentDisabled,
	}

	/// <summary>Visual state; the values index UIStyle.bkgndNames and txtNames.</summary>
	internal enum ElementState
	{
		Normal = 0,
		Pressed = 1,
		Disabled = 2,
		Focused = 3,
	}

	/// <summary>Horizontal placement of an element in its parent area.</summary>
	public enum HAlignment
	{
		Default,
		Left,
		Center,
		Right,
		Stretch,
	}

	/// <summary>Vertical placement of an element in its parent area.</summary>
	public enum VAlignment
	{
		Default,
		Top,
		Center,
		Bottom,
		Stretch,
	}

	/// <summary>What a parent panel lets a child do with its layout.</summary>
	[Flags]
	public enum LayoutBehaviorRules
	{
		None = 0,
		Moveable = 0x1,
		HorizontalSizeable = 0x2,
		VerticalSizeable = 0x4,
		SizeableMask = HorizontalSizeable | VerticalSizeable,
		Sizeable = SizeableMask,
		MoveableAndSizeable = Moveable | Sizeable,
		SizeToContent = 0x8,
		MoveableAndSizeAndEditSize = MoveableAndSizeable | SizeToContent,
		HeightIsFixed = 0x10,
		WidthCanGrow = 0x20,
		ResizeHorz = 0x40,
		RightShift = 0x80,
		DownShift = 0x100,
	}

	/// <summary>Coordinate systems a mouse position can be converted to.</summary>
	public enum CoordinateSystem
	{
		Screen,
		Container,
		Content,
	}

	/// <summary>Direction of a touch drag.</summary>
	[Flags]
	public enum GestureDirection
	{
		None = 0,
		HorizontalTouch = 1,
		VerticalTouch = 2,
	}

	[Flags]
	internal enum MouseFlags
	{
		UpEventCanceled = 1,
		ClickCanceled = 2,
		TouchCapture = 4,
	}

	/// <summary>Which elements a hit test passes over.</summary>
	public enum GetElementAtPointSkip
	{
		Invisible,
		Disabled,
		Transparent,
	}

	/// <summary>How a brush image is placed.</summary>
	public enum ImageLayout
	{
		None,
		Tile,
		Center,
		Stretch,
		Fill,
		Fit,
	}

	/// <summary>Text drawing options.</summary>
	[Flags]
	public enum DrawStringOptions
	{
		None = 0,
		AutoEllipsis = 1,
		NoWrap = 2,
		VAlignSensitive = 4,
	}

	[Flags]
	internal enum InternalBrushFlags : ushort
	{
		ObjectIsShared = 0x1,
		Scaled = 0x2,
		DoNotScaleBorders = 0x4,
		ScaledOther = 0x8,
		DoNotSerializeImage = 0x10,
		SharedImage = 0x20,
		NoGradients = 0x40,
		CornerRadiusScaled = 0x80,
		PenZoomEmbed = 0x100,
		Changed = 0x200,
	}

	/// <summary>Which brush properties changed.</summary>
	[Flags]
	public enum BrushProperty
	{
		None = 0,
		BackColor = 0x1,
		BorderColor = 0x2,
		BorderThickness = 0x4,
		Gradiend = 0x8,
		Image = 0x10,
		ImageLayout = 0x20,
		CornerRadius = 0x40,
		CornerStyle = 0x80,
		Color = BackColor | BorderColor,
		All = 0xFF,
	}

	/// <summary>Which text properties changed.</summary>
	[Flags]
	public enum TextProperty
	{
		Font = 1,
		ForeColor = 2,
		ShadowForeColor = 4,
		All = 7,
	}

	internal enum AppearanceStyle
	{
		Default,
		DefaultGlossy,
		Vista,
		ColorizedGradient,
		Custom,
	}

	/// <summary>Border widths by name.</summary>
	internal static class BoundStyle
	{
		internal const int Normal = 1;
	}

	[Flags]
	internal enum LabelInternalFlags : byte
	{
		AutoEllipsis = 0x1,
		NoWrap = 0x2,
		AutoCheck = 0x4,
		IsTwoStateButton = 0x8,
		Indeterminate = 0x10,
		StateIconsCloned = 0x20,
	}

	/// <summary>Where the image stands against the text.</summary>
	public enum TextImageRelation
	{
		Overlay,
		ImageBeforeText,
		TextBeforeImage,
		ImageAboveText,
		TextAboveImage,
	}

	/// <summary>State of a check box.</summary>
	public enum CheckState
	{
		Unchecked,
		Checked,
		Indeterminate,
	}

	/// <summary>Built-in state images of the theme.</summary>
	public enum StateIcon
	{
		None,
		CheckBoxOn,
		CheckBoxOff,
		RadioBoxOn,
		RadioBoxOff,
		ArrowRight,
		Delete,
	}

	/// <summary>Arrow drawn on a spin button.</summary>
	public enum AdornmentType
	{
		None,
		UpArrow,
		DownArrow,
		LeftArrow,
		RightArrow,
	}

	/// <summary>Directions a view scrolls in; BothSingle scrolls one axis at a time.</summary>
	[Flags]
	public enum ScrollDirection
	{
		None = 0,
		Horizontal = 1,
		Vertical = 2,
		Both = Horizontal | Vertical,
		BothSingle = Both | 4,
	}

	/// <summary>Phase of a scroll.</summary>
	public enum ScrollType
	{
		None,
		Start,
		Scroll,
		ThumbTrack,
		End,
	}

	/// <summary>Scroller property that changed.</summary>
	public enum ScrollerPropery
	{
		Orientation,
		SmallChange,
		LargeChange,
	}

	public enum ScrollBarArrowButtonsLayout
	{
		None,
		Edges,
		Beginning,
		End,
	}

	public enum ScrollBarThumbGripStyle
	{
		None,
		Lines,
	}

	public enum ScrollBarTrackClickBehavior
	{
		Scroll,
		Jump,
	}

	/// <summary>When scroll bars show.</summary>
	public enum ScrollBarsMode
	{
		Default,
		Autohide,
		Everytime,
		OutOfContent,
	}

	/// <summary>Overscroll allowed at the ends of a document.</summary>
	[Flags]
	public enum BounceMode
	{
		BothSides = 0,
		DontAllowBounce = 1,
		AlwaysVertical = 2,
		AlwaysHorizontal = 4,
		HorizontalAndAlwaysVertical = 8 | AlwaysVertical,
	}

	public enum ScrollSnapMode
	{
		None,
		SnapToGrid,
		SnapToPage,
	}

	[Flags]
	internal enum ScrollViewFlags
	{
		EnableScroll = 0x1,
		DrawScrollers = 0x2,
		HasScrollers = 0x4,
		LockLayoutUpdate = 0x8,
		PanoramaView = 0x10,
		SpinningMode = 0x20,
		LoopScrollEnabled = 0x40,
		LoopScrolling = 0x80,
		SelectionNtfLocked = 0x100,
		DisableScrollDC = 0x200,
		ForceRedrawScrollDC = 0x400,
		EnableTouch = 0x800,
		IgnoreClick = 0x1000,
		ReturnClick = 0x2000,
		AlignCellWidth = 0x4000,
		AutoResizeCell = 0x8000,
		ClipToBorders = 0x10000,
		DoNotOptimizePadding = 0x20000,
		ShowBackground = 0x40000,
		StrokeBackground = 0x80000,
		UseThumbWhenDragging = 0x100000,
		CalculateThumbWhenDraggingExtent = 0x200000,
		CalculationAfterStopDragging = 0x400000,
		HideAutoscrollersDraggingOut = 0x800000,
	}

	/// <summary>What caused a selection change.</summary>
	public enum ChangeAction
	{
		None,
		Mouse,
		Key,
		Return,
	}

	/// <summary>Look of an option row.</summary>
	public enum OptionLabelType
	{
		Default,
		Button,
		Picker,
		Radio,
	}

	[Flags]
	internal enum InternalOptionItemFlags
	{
		Disabled = 0x1,
		AutoHeight = 0x2,
		IsHeightExplicitlySet = 0x4,
		Measured = 0x8,
		WrapText = 0x10,
		WrapSubTitle = 0x20,
		FullRowTouch = 0x40,
		ReducedLayout = 0x80,
		EditMode = 0x100,
		Editing = 0x200,
	}

	/// <summary>Bar item property that changed.</summary>
	public enum BarItemPropertyName
	{
		Text,
		Enabled,
		Visible,
		Check,
		StateImage,
		ImageList,
		ImageTransparentColor,
	}

	[Flags]
	internal enum UIBarItemFlags
	{
		Checked = 1,
		Disabled = 2,
		Hidden = 4,
	}

	/// <summary>Buttons of a form's button bar.</summary>
	public enum FormButtonsType
	{
		ButtonOK,
		ButtonCancel,
		ButtonCustom1,
		ButtonCustom2,
	}

	public enum UIComboBoxStyle
	{
		DropDown,
		DropDownList,
	}

	/// <summary>Buttons shown by a date-time form.</summary>
	public enum DateTimeButtons
	{
		Default,
		Button_None,
		Buttons_OKCancel,
		Buttons_OKTodayCancel,
		Buttons_NoneToday,
	}

	/// <summary>What the title of a date-time form shows.</summary>
	public enum DateTimeTitleMode
	{
		Default,
		None,
		CurrentDate,
		CurrentTime,
		DayName,
		Custom,
	}

	/// <summary>Action of a text box button.</summary>
	public enum TextBoxAction
	{
	}

	public enum UITextBoxButtonVisibleMode
	{
		Always,
	}

	public enum UIInkBoxContentsChangedType
	{
	}

	/// <summary>Colours a colour picker offers.</summary>
	public enum ColorPickerMode
	{
		SimpleList,
		ColorSets,
		UserDefined,
	}

	/// <summary>How a grid line position is given.</summary>
	public enum GridLineValueType
	{
		Percentage,
		Absolute,
	}
}

namespace Renvaren.UIElements.Effects
{
	/// <summary>Transition between two pictures.</summary>
	public enum AnimationEffect
	{
		None,
		AlphaBlend,
		MoveLeft, MoveRight, MoveUp, MoveDown,
		PushLeft, PushRight, PushUp, PushDown,
		CoverLeft, CoverRight, CoverUp, CoverDown,
		UncoverLeft, UncoverRight, UncoverUp, UncoverDown,
	}
}
