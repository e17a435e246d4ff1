namespace LANTAVIA.Libraries.VirtDatabase
{
	/// <summary>
	/// A table that CSelectPosition walks; the caller hands it in.
	/// </summary>
	public interface ITableQuery
	{
		int RowCount { get; }
	}
}
