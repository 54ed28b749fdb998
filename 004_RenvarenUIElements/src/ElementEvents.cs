using System;
using System.ComponentModel;
using System.Drawing;

namespace Renvaren.UIElements
{
	public delegate void UIPaintEventHandler(object sender, UIPaintEventArgs e, Rectangle rect);
	public delegate void UIInvalidateEventHandler(object sender, UIInvalidateEventArgs e);
	public delegate void UIMouseEventHandler(object sender, UIMouseEventArgs e);
	public delegate void UIContextMenuPopupEventHandler(object sender, UIContextMenuPopupEventArgs e);
	public delegate void UIElementEventHandler(object sender, UIElementEventArgs e);
	public delegate void UIBrushEventHandler(object sender, UIBrushEventArgs e);
	public delegate void UITextEventHandler(object sender, UITextEventArgs e);
	public delegate void UIScrollPositionChangedEventHandler(object sender, UIScrollPositionChangedEvent e);
	public delegate void UIScrollEventHandler(object sender, UIScrollEventArgs e);
	public delegate void SelectedIndexChangedEventHandler(object sender, SelectedIndexChangedEventArgs e);
	public delegate void SelectedIndexChangingEventHandler(object sender, SelectedIndexChangingEventArgs e);
	public delegate void BarItemPropertyChangedEventHandler(object sender, BarItemPropertyChangedEventArgs e);
	public delegate void UITextBoxButtonEventHandler(object sender, UITextBoxButtonEventArgs e);
	public delegate void SelectTemplateEventHandler(object sender, SelectTemplateEventArgs e);

	/// <summary>The rectangle, in element coordinates, that was invalidated.</summary>
	public class UIInvalidateEventArgs : EventArgs
	{
		public UIInvalidateEventArgs(Rectangle r) { InvalidRect = r; }
		public Rectangle InvalidRect { get; private set; }
	}

	/// <summary>A context menu is about to open at Location; set Cancel to stop it.</summary>
	public class UIContextMenuPopupEventArgs : CancelEventArgs
	{
		public UIContextMenuPopupEventArgs(Point p) { Location = p; }
		public Point Location { get; private set; }
	}

	/// <summary>An element was added to or removed from a panel.</summary>
	public class UIElementEventArgs : EventArgs
	{
		public UIElementEventArgs(UIElement e) { Element = e; }
		public UIElement Element { get; private set; }
	}

	/// <summary>The selected index changed.</summary>
	public class SelectedIndexChangedEventArgs : EventArgs
	{
		public SelectedIndexChangedEventArgs(int newIndex, int oldIndex, ChangeAction action)
		{
			NewIndex = newIndex; OldIndex = oldIndex; Action = action;
		}
		public int NewIndex { get; private set; }
		public int OldIndex { get; private set; }
		public ChangeAction Action { get; private set; }
	}

	/// <summary>The selected index is about to change; set Cancel to keep the old one.</summary>
	public class SelectedIndexChangingEventArgs : CancelEventArgs
	{
		public SelectedIndexChangingEventArgs(int newIndex, int oldIndex, ChangeAction action)
		{
			NewIndex = newIndex; OldIndex = oldIndex; Action = action;
		}
		public int NewIndex { get; private set; }
		public int OldIndex { get; private set; }
		public ChangeAction Action { get; private set; }
	}

	/// <summary>A property of a tool bar item changed.</summary>
	public class BarItemPropertyChangedEventArgs : EventArgs
	{
		public BarItemPropertyChangedEventArgs(UIBarItem item, BarItemPropertyName name)
		{
			Item = item; PropertyName = name;
		}
		public UIBarItem Item { get; private set; }
		public BarItemPropertyName PropertyName { get; private set; }
	}

	/// <summary>A button of a form's button bar was pressed.</summary>
	public class FormButtonPressedEventArgs : EventArgs
	{
		public FormButtonPressedEventArgs(FormButtonsType type) { ButtonsType = type; }
		public FormButtonsType ButtonsType { get; private set; }
	}

	/// <summary>A text box button was added, removed or changed; null and -1 when all were cleared.</summary>
	public class UITextBoxButtonEventArgs : EventArgs
	{
		public UITextBoxButtonEventArgs(UITextBoxButton button, int index) { Button = button; Index = index; }
		public UITextBoxButton Button { get; private set; }
		public int Index { get; private set; }
	}

	/// <summary>An option value is about to change; a handler may cancel it or replace NewValue.</summary>
	public class UIOptionItemChangingEventArgs : CancelEventArgs
	{
		public UIOptionItemChangingEventArgs(OptionItem item, object oldValue, object newValue)
		{
			Item = item; OldValue = oldValue; NewValue = newValue;
		}
		public OptionItem Item { get; private set; }
		public object OldValue { get; private set; }
		public object NewValue { get; set; }
	}

	/// <summary>An option item was changed or activated.</summary>
	public class UIOptionActionEventArgs : EventArgs
	{
		public UIOptionActionEventArgs(OptionItem item) { Item = item; }
		public OptionItem Item { get; private set; }
	}
}
