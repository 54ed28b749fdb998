/*
 * A combo box whose drop-down is a UIRoller, hooked for selection changes and clicks when created.
 * Before each drop-down, the roller's layout is refreshed if flagged and its width is fixed to the
 * larger of the picker's width and the roller's optimal cell width. Focus moves to the roller
 * after the base drop-down runs.
 */
using System.ComponentModel;
using System.Drawing;
using System.Xml.Serialization;

namespace Renvaren.UIElements
{
	public class UIRollerPicker : UIComboBox
	{
		public UIRollerPicker() : base()
		{
		}
		protected override void Dispose(bool disposing)
		{
			base.Dispose(disposing);
		}
		protected override UIControl CreateDropDownContent()
		{
			UIRoller test = new UIRoller();
			test.SelectedIndexChanged += OnSelectedIndexChanged;
			test.Click += OnDropDownClick;

			return test;
		}
		protected override void OnDropDownClick(object sender, UIMouseEventArgs e)
		{
			base.OnDropDownClick(sender, e);
		}
		protected override void OnDroppingDown(System.ComponentModel.CancelEventArgs args)
		{
			UIRoller roller = this.ListView as UIRoller;
			if(roller != null)
			{
				int w = this.Width;
				if (roller.HasFlags(ElementInternalFlags.LayoutUpdated))
				{
					roller.UpdateLayout();
				}
				int presW = roller.GetOptimalCellSize().Width;
				// Example: a picker 120 wide with an optimal cell of 150 gives a roller 150 wide;
				// a picker 200 wide gives 200.
				if (w < presW) w = presW;

				roller.AutoSize = false;
				roller.Size = new Size(w, roller.Height);
				base.OnDroppingDown(args);

				roller.Focus();
			}
			else
			{
				base.OnDroppingDown(args);
			}	
		}
	}
}
