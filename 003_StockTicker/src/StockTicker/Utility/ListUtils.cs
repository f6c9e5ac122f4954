/*
 * Disposes each item of a list of disposables and then empties the list; a null list is ignored.
 */
using System;
using System.Collections.Generic;

namespace StockTicker.Utility
{
    public class ListUtils<T> where T: IDisposable
    {
        public static void DisposeList(List<T> list)
        {
            if (list == null)
            {
                return;
            }

            foreach (T obj in list)
            {
                obj.Dispose();
            }
            list.Clear();
        }
    }
}
