/*
 * Tracks the heights of variable-height rows in a list view, so that scrolling, drawing and hit
 * testing can find rows without measuring the whole list. DynamicRowsList keeps one ushort per
 * row: the top bit means the row still needs measuring, the next bit marks a fixed height from
 * SetRowHeight, and the rest hold the height without padding. Rows are measured lazily through the
 * list view's MeasureTemplateHeight as they come into range. The first visible row and the last
 * row are cached with their positions, so a scroll walks from the last known row rather than from
 * row 0. Whenever the end of the list is reached, the list view's document height is corrected.
 * CalculateDraw fills ListViewInfo and ListViewDrawInfo with the visible range, and GetCellBounds
 * and GetRowAtPosition later use that range.
 */
using System;
using System.ComponentModel;
using System.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Index is the row, Position its logical top and Height its height including vertical padding;
	/// Index -1 marks the entry as not computed.
	/// </summary>
	internal struct ListRowInfo
	{
		public int Index;
		public int Position;
		public int Height;

		public ListRowInfo(int c)
		{
			Index = c;
			Position = 0;
			Height = 0;
		}
		public static readonly ListRowInfo Empty = new ListRowInfo(-1);
	}

	internal struct ListViewInfo
	{
		public int StartIndex;
		public int EndIndex;
		public int StartLogPos;
		/// <summary>
		/// StartLogPos is a position in the whole document, while StartViewPos and EndViewPos are
		/// in the view's drawing coordinates.
		/// </summary>
		public int StartViewPos;	
		public int EndViewPos;

		public ListViewInfo(int i)
		{
			StartIndex = i;
			StartViewPos = StartLogPos = 0;
			EndIndex = 0;
			EndViewPos = 0;
		}

		public void Offset(int offset)
		{
			StartLogPos += offset;
			StartViewPos += offset;			
			EndViewPos += offset;
		}

		/// <summary>
		/// Moves only the drawing positions; Offset also moves the logical start.
		/// </summary>
		public void OffsetView(int offset)
		{			
			StartViewPos += offset;
			EndViewPos += offset;
		}

		public static readonly ListViewInfo Empty = new ListViewInfo(0);
	}



	internal struct ListViewDrawInfo
	{
		public int StartDrawIndex;
		public int StartDrawPos;

		//for h scrolling
		public int StartClipPos;
		public int EndClipPos;
		public bool CanScrollInLoop;

		public ListViewDrawInfo(int minPos, int maxPos)
		{
			StartClipPos = minPos;
			EndClipPos = maxPos;
			StartDrawIndex = 0;
			StartDrawPos = 0;
			CanScrollInLoop = false;
		}		

		/// <summary>
		/// The overlap test is strict, so a template whose right edge equals StartClipPos, or whose
		/// left edge equals EndClipPos, is outside the clip area.
		/// </summary>
		public bool InClipHArea(UIControl template)
		{
			Rectangle r = template.Bounds;
			if (r.Right > StartClipPos)
			{
				if (template.Bounds.Left < EndClipPos)
					return true;
			}
			return false;
		}
	}

	internal class DynamicRowsList
	{
		/// <summary>
		/// With both flag bits in use, the low 14 bits hold the height.
		/// </summary>
		const ushort MeasureHeight = 0x8000;
		const ushort CustomHeight = 0x4000;
		/// <summary>
		/// The height array grows and shrinks in blocks of this many rows.
		/// </summary>
		const int ArrayBlock = 100;

		UIBaseListView m_listView;
		ushort[] m_rowInfo;
		ListRowInfo m_firstVisibleRow = ListRowInfo.Empty;
		ListRowInfo m_lastRow = ListRowInfo.Empty;

		public DynamicRowsList(UIBaseListView listView)
		{
			m_listView = listView;
		}

		public void OnDataChanged(ListChangedEventArgs e)
		{
			switch (e.ListChangedType)
			{
				case ListChangedType.Reset:
					// Added rows resize the array first so the shift has room; deleted rows shift
					// first so entries are moved before the array is truncated.
					OnItemCountChanged();
					break;
				case ListChangedType.ItemAdded:
					OnItemCountChanged();
					ShiftRows(e.NewIndex, 1);
					break;
				case ListChangedType.ItemDeleted:
					ShiftRows(e.NewIndex, -1);
					OnItemCountChanged();
					break;
				case ListChangedType.ItemMoved:
					// A move or change only marks the affected rows for measuring again.
					Reset(e.NewIndex);
					Reset(e.OldIndex);
					break;
				case ListChangedType.ItemChanged:
					Reset(e.NewIndex);
					break;
			}
		}

		private void ShiftRows(int index, int delta)
		{
			if (m_rowInfo == null || index < 0 || index >= m_rowInfo.Length)
				return;
			int len = m_rowInfo.Length - index - 1;
			if (delta > 0)
			{
				// Entries from index on move one place right, the last one drops off, and the new
				// row is marked for measuring.
				Array.Copy(m_rowInfo, index, m_rowInfo, index + 1, len);
				m_rowInfo[index] = MeasureHeight;
			}
			else
			{
				// Entries after index move one place left, and the freed last slot is marked for
				// measuring.
				Array.Copy(m_rowInfo, index + 1, m_rowInfo, index, len);
				m_rowInfo[m_rowInfo.Length - 1] = MeasureHeight;
			}
		}

		private void OnItemCountChanged()
		{
			int count = m_listView.DataObjectCount;
			// Cached positions are dropped because they may no longer match the rows.
			m_lastRow = ListRowInfo.Empty;
			m_firstVisibleRow = ListRowInfo.Empty;
			// Rounds up to the next block strictly above the count: 0 gives 100, 99 gives 100, 100
			// gives 200 and 250 gives 300.
			count = (count / ArrayBlock + 1) * ArrayBlock;
			if (count == 0 || m_rowInfo == null)
			{
				m_rowInfo = new ushort[count];
				for (int i = 0; i < m_rowInfo.Length; i++)
					m_rowInfo[i] = MeasureHeight;
				return;
			}
			int iOldSize = m_rowInfo.Length;
			// Growing keeps measured heights and marks the new slots for measuring; shrinking
			// keeps the leading entries.
			if (count > iOldSize)
			{
				ushort[] old = new ushort[count];
				Array.Copy(m_rowInfo, 0, old, 0, iOldSize);
				for (int i = iOldSize; i < count; i++)
					old[i] = MeasureHeight;
				m_rowInfo = old;
			}
			else if (count < iOldSize)
			{
				ushort[] n = new ushort[count];
				Array.Copy(m_rowInfo, 0, n, 0, count);
				m_rowInfo = n;
			}
		}

		public void OnHeightChanged(int itemIndex, int height)
		{
			if (m_rowInfo != null)
			{
				int oldH = GetRowHeight(itemIndex);
				// GetRowHeight returns -1 out of range, so those rows are skipped; a row still
				// waiting to be measured returns its flag bit and so always compares unequal.
				if (oldH >= 0 && oldH != height)
					Reset(itemIndex);
			}
		}

		public void SetRowHeight(int row, int height)
		{
			if (m_rowInfo == null)
				OnItemCountChanged();
			if (row >= 0 && row < m_rowInfo.Length)
			{
				// The pending-measure bit is kept; a negative height drops the custom flag, and
				// height 40 on a measured row stores 0x4000 | 0x28 = 0x4028.
				UInt16 iFlag = (UInt16)(m_rowInfo[row] & MeasureHeight);
				if (height < 0)
					m_rowInfo[row] = iFlag;//measure height
				else
					m_rowInfo[row] = (ushort)((ushort)height | iFlag | CustomHeight);
				// The cached last row is dropped because its position depends on the selected
				// row's size.
				if (row == m_listView.SelectedIndex)
					m_lastRow.Index = -1;//selected row could change its size
			}
		}

		public void Reset(int row)
		{
			if (m_rowInfo != null && row >= 0 && row < m_rowInfo.Length)
			{
				ushort oldH = m_rowInfo[row];
				if (row == m_listView.SelectedIndex)
					m_lastRow.Index = -1;//selected row could change its size
				m_rowInfo[row] |= MeasureHeight;
				// Only a row that was measured before is measured again now; a row already pending
				// stays pending.
				if ((oldH & MeasureHeight) != MeasureHeight)//already calculated
				{
					using (Graphics gx = m_listView.ElementContainer.CreateGraphics())
					{
						int height = CalculateRowHeight(gx, null, row);
						int oldHeight = oldH & ~(CustomHeight | MeasureHeight);
						if (oldHeight != height)
						{
							height += m_listView.CellPadding.Vertical;
							oldHeight += m_listView.CellPadding.Vertical;
							// Cached positions are moved by the change in padded height instead of
							// being walked again; e.g. row 3 going from 80 to 100 with padding 4
							// moves a first visible row 10 by -84 + 104 = +20.
							if (m_firstVisibleRow.Index > row)
							{
								m_firstVisibleRow.Position -= oldHeight;
								m_firstVisibleRow.Position += height;
							}
							else if (m_firstVisibleRow.Index == row)
							{
								m_firstVisibleRow.Height = height;
							}
							int itemCount = m_listView.DataObjectCount;
							// The last row is corrected only while it is cached as the true last
							// item, and the document height is then set to its bottom.
							if (itemCount > 0 && m_lastRow.Index == itemCount - 1)
							{
								if (row < m_lastRow.Index)
								{
									m_lastRow.Position -= oldHeight;
									m_lastRow.Position += height;
								}
								else
									m_lastRow.Height = height;
								m_listView.CorrectDocumentHeight(m_lastRow.Position + m_lastRow.Height);
							}
							m_listView.InvalidateContent();
						}
					}
				}
			}            
		}

		public int GetRowHeight(int iIndex)
		{
			if (iIndex < 0 || iIndex >= m_rowInfo.Length)
				return -1;
			// Only the custom flag is removed, so a row still waiting to be measured returns 32768
			// or more.
			return m_rowInfo[iIndex] & ~CustomHeight;
		}

		//without padding, does not check row bounds
		private int UnsafeRowHeight(Graphics gx, int iIndex)
		{
			// No bounds check, so callers must pass an index inside the array; heights are without
			// padding.
			ushort ret = m_rowInfo[iIndex];
			if ((ret & CustomHeight) == CustomHeight)//custom height
				return (ret & ~(CustomHeight | MeasureHeight));
			else if ((ret & MeasureHeight) == MeasureHeight)//height could change after measure
				return (m_rowInfo[iIndex] = (ushort)m_listView.MeasureTemplateHeight(gx, null, iIndex));
			return ret;
		}

		//without padding
		public int CalculateRowHeight(Graphics gx, UIControl tmp, int iIndex)
		{
			if (iIndex >= 0 && iIndex < m_rowInfo.Length)
			{
				ushort ret = m_rowInfo[iIndex];
				if ((ret & CustomHeight) == CustomHeight)//custom height
				{
					// A selected row with a custom height that does not stretch is measured again,
					// since selection can change its size; without a template the fixed height is used.
					if (iIndex == m_listView.SelectedIndex && tmp != null && tmp.VerticalAlignment != VAlignment.Stretch)
						return (ushort)m_listView.MeasureTemplateHeight(gx, tmp, iIndex);
					return (ret & ~(CustomHeight | MeasureHeight));
				}
				else if ((ret & MeasureHeight) == MeasureHeight)//height could change after measure
					return (m_rowInfo[iIndex] = (ushort)m_listView.MeasureTemplateHeight(gx, tmp, iIndex));
				return ret;
			}
			// An index out of range counts as height 0.
			return 0;
		}

		//with padding
		public int CalculateRowHeight(ref Graphics gx, int iFirst, int last, int paddingH)
		{
			// The range is clamped to the array and each row adds its height plus paddingH; rows 2
			// to 4 with heights 20, 30 and 25 and padding 4 give 24 + 34 + 29 = 87.
			int retVal = 0;
			if (iFirst < 0)
				iFirst = 0;
			if (last >= m_rowInfo.Length)
				last = m_rowInfo.Length - 1;
			while (iFirst <= last)
			{
				int h = UnsafeRowHeight(gx, iFirst);//h could change after measure
				retVal += h + paddingH;
				iFirst++;
			}
			return retVal;
		}

		public Rectangle GetCellBounds(int iIndex, ref ListViewInfo rowInfo)
		{
			if (iIndex < 0 || iIndex >= m_listView.DataObjectCount)
				return Rectangle.Empty;
			Size size = m_listView.CellSize;
			int y, padding = m_listView.CellPadding.Vertical;
			if (iIndex < rowInfo.StartIndex || iIndex > rowInfo.EndIndex)
			{
				// Rows outside the computed range are placed as if every row had CellSize height;
				// e.g. row 50 with height 20 and padding 4 gives y = 1200.
				y = (iIndex * (size.Height + padding));
			}
			else
			{
				Graphics gx = null;
				y = rowInfo.StartLogPos;
				// Inside the range, y is StartLogPos plus the padded heights of the rows before
				// iIndex, and the height is the row's own unpadded height.
				y += CalculateRowHeight(ref gx, rowInfo.StartIndex, iIndex - 1, padding);
				size.Height = CalculateRowHeight(ref gx, iIndex, iIndex, 0);
				if (gx != null)
					gx.Dispose();
			}
			Thickness thickness = m_listView.CellPadding;
			return new Rectangle(thickness.Left, m_listView.CellPadding.Top + y, size.Width, size.Height);
		}

		public void CalculateToEnd(ref ListRowInfo rowInfo, int expectedHeight, int count)
		{
			int padding = m_listView.CellPadding.Vertical;
			int index = rowInfo.Index;
			if (index >= 0 && index < count)
			{
				using (Graphics gx = m_listView.ElementContainer.CreateGraphics())
				{
					// Walks down from rowInfo until its Position reaches expectedHeight; Position
					// ends at the top of the last row walked and Height is that row's padded
					// height.
					while (rowInfo.Position < expectedHeight)
					{
						int height = UnsafeRowHeight(gx, index);//height could change after measure
						rowInfo.Height = height + padding;
						rowInfo.Index = index;
						if (++index >= count)
							break;
						rowInfo.Position += rowInfo.Height;
					}
					// Index -1 means the walk stopped before the last item, so the true end is
					// still unknown.
					if (index < count)
						rowInfo.Index = -1;
				}
			}
		}

		private int FindIndexOnPosition(Graphics gx, int scrollPos, int count)
		{
			if (count == 0)
			{
				m_firstVisibleRow = ListRowInfo.Empty;
				return 0;
			}
			int iPos = 0, iFirst = 0;
			int padding = m_listView.CellPadding.Vertical;
			if (m_rowInfo == null || count > m_rowInfo.Length)
				OnItemCountChanged();
			if (m_firstVisibleRow.Index >= 0)
			{
				// The cached first visible row is reused when the scroll position has not changed.
				if (scrollPos == m_firstVisibleRow.Position)
					return m_firstVisibleRow.Index;
				iFirst = m_firstVisibleRow.Index;
				iPos = m_firstVisibleRow.Position;
				if (scrollPos < m_firstVisibleRow.Position)
				{
					// Scrolling up walks backwards from the cached row, measuring rows on the way,
					// until it passes scrollPos or reaches row 0.
					while (iPos + m_firstVisibleRow.Height >= scrollPos && iFirst - 1 >= 0)
					{
						int iHeight;
						iFirst--;
						iHeight = UnsafeRowHeight(gx, iFirst);//height could change after measure
						m_firstVisibleRow.Height = iHeight + padding;
						iPos -= m_firstVisibleRow.Height;
					}
					m_firstVisibleRow.Index = iFirst;
					m_firstVisibleRow.Position = iPos;
					return iFirst;
				}
			}
			while (true)
			{
				int iHeight = UnsafeRowHeight(gx, iFirst);
				m_firstVisibleRow.Height = iHeight + padding;
				// Walks down while the current row ends at or before scrollPos; with 20-pixel rows
				// and no padding, scrollPos 45 stops at row 2, position 40.
				if (iPos + m_firstVisibleRow.Height <= scrollPos && iFirst + 1 < count)
				{
					iPos += m_firstVisibleRow.Height;
					iFirst++;
				}
				else
					break;
			}
			m_firstVisibleRow.Index = iFirst;
			m_firstVisibleRow.Position = iPos;
			return iFirst;
		}

		private void CalculateToEnd(Graphics gx, ref int startIndex, ref int startPos, ref int height, int endPos, int count)
		{
			int padding = m_listView.CellPadding.Vertical;
			// count becomes the last valid index, so the walk never passes the last row; it stops
			// at the row that contains endPos.
			count--;
			while (startPos + height <= endPos && startIndex < count)
			{
				startIndex++;
				startPos += height;
				height = UnsafeRowHeight(gx, startIndex) + padding;//height could change after measure
			}            
		}

		public void CalculateDraw(Graphics gx, ref ListViewInfo rowInfo, ref ListViewDrawInfo draw, int scrollPos, int viewOffset, int count, int minViewPos, int maxViewPos)
		{
			int viewClipStart = 0;
			if (scrollPos < viewOffset)
			{
				// When scrollPos is before viewOffset, the content starts lower in the view by the
				// difference and the walk starts from row 0.
				viewClipStart = viewOffset - scrollPos;//content is scrolled from start position
				scrollPos = 0;
			}
			else
				scrollPos -= viewOffset;//content is scrolled from virtual viewOffset
			FindIndexOnPosition(gx, scrollPos, count);			
			if (m_firstVisibleRow.Position < scrollPos)
				viewClipStart -= scrollPos - m_firstVisibleRow.Position;//clip start row due to scrolling up to a row
			rowInfo.StartIndex = m_firstVisibleRow.Index;
			rowInfo.StartLogPos = m_firstVisibleRow.Position;
			//set positions to the rect coordinates
			rowInfo.StartViewPos = viewClipStart + minViewPos;
			draw.StartDrawIndex = rowInfo.StartIndex;
			draw.StartDrawPos = rowInfo.StartViewPos;
			int height = m_firstVisibleRow.Height;
			// Rows that end before the clip start are skipped, which leaves the first row to draw.
			CalculateToEnd(gx, ref draw.StartDrawIndex, ref draw.StartDrawPos, ref height, draw.StartClipPos, count);
			// calculate end row
			rowInfo.EndIndex = draw.StartDrawIndex;
			rowInfo.EndViewPos = draw.StartDrawPos;
			// Continues from the first drawn row to the row that contains maxViewPos.
			CalculateToEnd(gx, ref rowInfo.EndIndex, ref rowInfo.EndViewPos, ref height, maxViewPos, count);
			if (m_lastRow.Index < 0)
			{
				//check if end is not reachable
				int dist = rowInfo.StartLogPos * 3 / 2;
				int actDocSize = m_listView.DocumentSize.Height;
				// The end is looked for when fewer than 10 rows remain after the end row, or when
				// StartLogPos is past two thirds of the document height (1.5 * StartLogPos >
				// height).
				if ((count - rowInfo.EndIndex) < 10 || dist > actDocSize)
				{
					// Measures from the first visible row to four thirds of the document height,
					// e.g. 3000 gives 4000, then corrects the document height to the last row
					// reached.
					int last = actDocSize + actDocSize / 3;
					m_lastRow.Index = rowInfo.StartIndex;
					m_lastRow.Position = rowInfo.StartLogPos;
					CalculateToEnd(ref m_lastRow, last, count);
					m_listView.CorrectDocumentHeight(m_lastRow.Position + m_lastRow.Height);            
				}
			}
			// EndViewPos becomes the bottom of the end row rather than its top.
			rowInfo.EndViewPos += height;
		}

		public int GetRowAtPosition(int y, ref ListViewInfo rowInfo)
		{
			// Positions above the computed start return -1; y equal to StartLogPos returns
			// StartIndex without measuring.
			if (y >= rowInfo.StartLogPos)
			{
				Graphics gx = null;
				int padding = m_listView.CellPadding.Vertical;
				int padded = rowInfo.StartLogPos;
				int start = rowInfo.StartIndex;
				int count = m_listView.DataObjectCount;
				int index = start;
				// Walks down from StartIndex, adding padded heights, until y falls inside a row;
				// running past the last item returns -1.
				while (y > padded)
				{
					int height = CalculateRowHeight(ref gx, start, start, padding);
					index = start;
					if (y < padded + height)
						break;
					if (++start >= count)
					{
						index = -1;
						break;
					}
					padded += height;
				}
				// CalculateRowHeight receives gx by reference, so a Graphics held after the walk
				// is disposed here.
				if (gx != null)
					gx.Dispose();
				return index;
			}
			return -1;
		}
	}
}
