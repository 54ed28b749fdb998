/*
 * Keeps one process-wide list of shared, reference-counted drawing items and gives callers a short
 * index into it instead of the item itself. Slot 0 holds a placeholder, and index 0 means "no
 * item". The AddRef methods reuse a live item of the same type that compares Equal, or else fill
 * the first null slot or append. DelRef frees an item when its count reaches zero, and the IsValid
 * methods check whether a held index still matches the wanted parameters.
 */
using System;
using System.Drawing;
using System.Collections.Generic;

namespace Renvaren.UIElements.Internals
{
    internal class RoundCornerCache : List<BaseCaheItem>, IDisposable
    {
        internal static RoundCornerCache m_cache = new RoundCornerCache();

        public RoundCornerCache()
        {
            // The placeholder takes index 0, so real items get indexes from 1 upward and 0 can
            // serve as the empty handle.
            Add(new BaseCaheItem());
        }

        public void Dispose()
        {
            // Frees every non-null slot, including the placeholder, and leaves nulls behind
            // without shrinking the list.
            for (int i = 0; i < Count; i++)
            {
                BaseCaheItem item = this[i];
                if (item != null)
                {
                    item.Free();
                    this[i] = null;
                }
            }
        }
        public static short RegionAddRef(int round)
        {
            return m_cache.AddRef(new RoundRegion(round));
        }
        public static short AddRef(short iIndex)
        {
            if (iIndex >= 0 && iIndex < m_cache.Count)
            {
                m_cache[iIndex].m_refCount++;
                return iIndex;
            }

            // An out-of-range index returns 0, the empty handle, and changes no count.
            return 0;
        }
        public static short TriangleAddRef(int width, Color backColor, CacheItemType type)
        {
            // Transparent is stored as Empty, so requests made with either color match the same
            // cached entry.
            if (backColor == Color.Transparent)
                backColor = Color.Empty;
            return m_cache.AddRef(new BitmapItem(width, backColor, type));
        }
        public static short BitmapAddRef(int round, int thickness, Color border, Color backColor)
        {
            if (backColor == Color.Transparent)
                backColor = Color.Empty;
            return m_cache.AddRef(new CornerBitmapItem(round, thickness, border, backColor));
        }
        public static BaseCaheItem Get(short index)
        {
            return m_cache[index];
        }
        public static void DelRef(ref short index)
        {
            if (index > 0 && index < m_cache.Count)
            {
                BaseCaheItem item = m_cache[index];
                if (item != null)
                {
                    item.m_refCount--;
                    if (item.m_refCount <= 0)
                    {
                        item.Free();
                        m_cache[index] = null;

                        // Removes nulls from the end only, and stops at the first live item or at
                        // index 1 so the placeholder stays. Example: freeing B in [placeholder, A,
                        // null, B] leaves [placeholder, A].
                        for (int i = m_cache.Count - 1; i > 0 && m_cache[i] == null; i--)
                            m_cache.RemoveAt(i);
                    }
                }
            }
            // The caller's handle is reset to 0 in every case, so a second DelRef on the same
            // variable does nothing.
            index = 0;
        }

        private short AddRef(BaseCaheItem item)
        {
            int freeIndex = -1;
            // The search starts at 1 to skip the placeholder, and freeIndex keeps the first empty
            // slot for reuse. Example: with [placeholder, A, null, B] and no match, the new item
            // goes to index 2 with count 1.
            for (int i = 1; i < base.Count; i++)
            {
                BaseCaheItem ci = this[i];
                if (ci != null)
                {
                    if (ci.m_type == item.m_type && ci.Equal(item))
                    {
                        ci.m_refCount++;
                        return (short)i;
                    }
                }
                else if (freeIndex < 0)
                    freeIndex = i;
            }

            item.m_refCount++;
            if (freeIndex < 0)
            {
                base.Add(item);
                return (short)(base.Count - 1);
            }
            base[freeIndex] = item;
            return (short)freeIndex;
        }
        public static bool IsValidRegion(short iIndex, int round)
        {
            // Index 0 is rejected here, so the placeholder never counts as a region.
            if (iIndex > 0 && iIndex < m_cache.Count)
            {
                BaseCaheItem item = m_cache[iIndex];
                return item != null && item.m_type == CacheItemType.CornerRegion && ((RoundRegion)item).RoundRadius == round;
            }
            return false;
        }

        public static bool IsValidBitmap(short iIndex, int round, int thickness, Color border, Color bkgColor)
        {
            if (iIndex >= 0 && iIndex < m_cache.Count)
            {
                if (bkgColor == Color.Transparent)
                    bkgColor = Color.Empty;
                BaseCaheItem item = m_cache[iIndex];
                return
                    item != null && item.m_type == CacheItemType.CornerBitmap &&
                    ((CornerBitmapItem)item).Equal(round, thickness, border, bkgColor);
            }
            return false;
        }

        public static bool IsValidTriangle(short iIndex, int width, Color bkgColor, CacheItemType type)
        {
            if (iIndex >= 0 && iIndex < m_cache.Count)
            {
                BaseCaheItem item = m_cache[iIndex];
                return item != null && item.m_type == type && ((BitmapItem)item).Equal(width, bkgColor);
            }
            return false;
        }
    }
}
