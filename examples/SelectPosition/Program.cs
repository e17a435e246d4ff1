using System;
using System.IO;
using LANTAVIA.Libraries.VirtDatabase;

namespace SelectPosition
{
    /// <summary>
    /// Walks the lines of the text file named on the command line through CSelectPosition and
    /// prints each current row.
    /// </summary>
    internal static class Program
    {
        private class LineTable : ITableQuery
        {
            public string[] Lines;

            public int RowCount
            {
                get { return Lines.Length; }
            }
        }

        private static void Main(string[] args)
        {
            LineTable table = new LineTable { Lines = File.ReadAllLines(args[0]) };
            CSelectPosition position = new CSelectPosition();
            // The cursor reaches RowCount before it resets to -1, so each row is bounds-checked.
            for (position.Create(table); position.Current != -1; position.Next())
            {
                if (position.Current < table.RowCount)
                {
                    Console.WriteLine("{0}: {1}", position.Current, table.Lines[position.Current]);
                }
            }
        }
    }
}
