/*
 * Checks the two list elements over the seven weekday names. Tapping a UIListView row selects it
 * and reports a mouse-driven change. Dragging a UIRoller up by one row moves both its selection
 * and its scroll position by exactly one row.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.UIElements;
using Xunit;

namespace Renvaren.UIElements.Tests
{
	public class ListTests
	{
		static readonly List<string> Days = new List<string> { "Mon", "Tue", "Wed", "Thu", "Fri", "Sat", "Sun" };

		[Fact]
		public void ATappedRowIsSelectedAndReported()
		{
			UIListView list = new UIListView();
			list.Layout = new ElementLayout(0);
			list.DataSource = Days;
			using (TestHost host = new TestHost(list))
			{
				Assert.Equal(Days.Count, list.DataObjectCount);
				SelectedIndexChangedEventArgs seen = null;
				list.SelectedIndexChanged += (o, e) => seen = e;
				// The bounds of cell 3 are in content space, so they are converted before the tap,
				// which lands 5 pixels in and halfway down.
				Rectangle cell = list.ContentToContainer(list.GetCellBounds(3));
				host.Tap(new Point(cell.X + 5, cell.Y + cell.Height / 2));
				Assert.Equal(3, list.SelectedIndex);
				Assert.Equal("Thu", list.SelectedItem);
				Assert.Equal(3, seen.NewIndex);
				Assert.Equal(ChangeAction.Mouse, seen.Action);
			}
		}

		[Fact]
		public void DraggingARollerUpByOneRowSelectsTheNextItem()
		{
			UIRoller roller = new UIRoller();
			roller.DataSource = Days;
			using (TestHost host = new TestHost(roller))
			{
				int row = roller.CellSize.Height;
				// Rows are measured from the text, so each is taller than a line of it.
				Assert.True(row > roller.Font.Height, "row " + row);
				Rectangle r = roller.ElementToContainer();
				// The drag starts half a row below the centre, moves up in 5-pixel steps, and ends
				// exactly one row higher.
				int x = r.X + r.Width / 2, y = r.Y + r.Height / 2 + row / 2;
				host.Down(new Point(x, y));
				for (int d = 5; d <= row; d += 5)
					host.Move(new Point(x, y - d));
				host.Move(new Point(x, y - row));
				// A pause before release means no glide.
				System.Threading.Thread.Sleep(150);
				host.Up(new Point(x, y - row));
				Application.DoEvents();
				Assert.Equal(1, roller.SelectedIndex);
				// The scroll offset equals one row height, so the roller settled on row 1 with
				// nothing left over.
				Assert.Equal(row, roller.ScrollPosition.Y);
			}
		}
	}
}
