using System;
using System.Collections.Generic;
using System.Drawing;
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
				Rectangle cell = list.ContentToContainer(list.GetCellBounds(3));
				host.Tap(new Point(cell.X + 5, cell.Y + cell.Height / 2));
				Assert.Equal(3, list.SelectedIndex);
				Assert.Equal("Thu", list.SelectedItem);
				Assert.Equal(3, seen.NewIndex);
				Assert.Equal(ChangeAction.Mouse, seen.Action);
			}
		}

		[Fact]
		public void ARollerTurnsToTheSelectedItem()
		{
			UIRoller roller = new UIRoller();
			roller.DataSource = Days;
			using (new TestHost(roller))
			{
				roller.Select(4, true, 0);
				Assert.Equal(4, roller.SelectedIndex);
				Assert.Equal(4 * roller.CellSize.Height, roller.ScrollPosition.Y);
			}
		}
	}
}
