/*
 * Checks the cursor of CSelectPosition over a table in which only RowCount matters. After Create
 * the cursor is expected at row 0, and each Next moves it on by one row. It reaches RowCount
 * itself and only then resets to -1. Create with no table is expected to keep the cursor at -1,
 * bound to no table.
 */
using System.Collections.Generic;
using LANTAVIA.Libraries.VirtDatabase;
using Xunit;

namespace CsTests
{
    public class CSelectPositionTests
    {
        /// <summary>
        /// RowCount is settable so that each test picks the table size; left unset it is 0, as in
        /// the second test.
        /// </summary>
        private class Table : ITableQuery
        {
            public int RowCount { get; set; }
        }

        [Fact]
        public void WalksFromCreatePastTheLastRowToTheReset()
        {
            Table table = new Table { RowCount = 3 };
            CSelectPosition position = new CSelectPosition();
            position.Create(table);
            Assert.True(position.IsTableRef(table));

            List<int> seen = new List<int> { position.Current };
            // From 0 after Create, four Next calls on 3 rows are expected to give 1, 2, 3 and then
            // -1: the cursor stops once at RowCount before it resets.
            for (int i = 0; i < 4; i++)
            {
                position.Next();
                seen.Add(position.Current);
            }
            Assert.Equal(new[] { 0, 1, 2, 3, -1 }, seen);

            // A second Create on the same table followed by one Next is expected to end at -1,
            // with NotFound being the position itself.
            position.Create(table);
            position.Next();
            Assert.Same(position, position.NotFound);
            Assert.Equal(-1, position.Current);
        }

        [Fact]
        public void CreateWithNoTableStaysAtMinusOne()
        {
            CSelectPosition position = new CSelectPosition();
            position.Create(null);
            Assert.Equal(-1, position.Current);
            // Create got null here, so IsTableRef recognises no table at all, not even an empty
            // one.
            Assert.False(position.IsTableRef(new Table()));
        }
    }
}
