/*
 * Tracks a row cursor over an ITableQuery, with -1 meaning no position; Create binds a table and
 * advances to row 0, or stays at -1 when the table is null.
 */
namespace LANTAVIA.Libraries.VirtDatabase
{
	public class CSelectPosition
	{
		private int m_Current = -1;
		private ITableQuery m_Table;

		public void Create(ITableQuery aTable)
		{
			this.m_Table = aTable;
			this.m_Current = -1;
			this.Next();
		}
		public bool IsTableRef(ITableQuery aTable)
		{
			return object.ReferenceEquals(this.m_Table, aTable);
		}
		public void Next()
		{
			if (this.m_Table == null || this.m_Current >= this.m_Table.RowCount)
			{
				this.m_Current = -1;
			}
			else
			{
				this.m_Current++;
			}
		}
		public CSelectPosition NotFound
		{
			get
			{
				// Reading this property resets the cursor to -1 and returns the same instance.
				this.m_Current = -1;
				return this;
			}
		}
		public int Current
		{
			get
			{
				return this.m_Current;
			}
		}
	}
}
