// Stand-in for SAMSON.TurboDataSet: a data set read from XML and its tables, handed on to
// System.Data.DataSet.
using System.Collections.Generic;
using System.Data;

namespace SAMSON.TurboDataSet
{
    public class CTurboDataSet
    {
        private readonly DataSet m_dataSet = new DataSet();

        public void readXml(string a_path)
        {
            m_dataSet.ReadXml(a_path);
        }

        /// <summary>
        /// The table of that name, or Nothing.
        /// </summary>
        public CTurboDataTable getTable(string a_name)
        {
            DataTable table = m_dataSet.Tables[a_name];
            return table == null ? null : new CTurboDataTable(table);
        }
    }

    public class CTurboDataTable
    {
        private readonly DataTable m_table;

        public CTurboDataTable(DataTable a_table)
        {
            m_table = a_table;
        }

        public IEnumerable<string> columns
        {
            get
            {
                foreach (DataColumn column in m_table.Columns)
                {
                    yield return column.ColumnName;
                }
            }
        }

        public int rowCount
        {
            get { return m_table.Rows.Count; }
        }

        public int getRowCount()
        {
            return rowCount;
        }

        public string getItem(string a_column, int a_row)
        {
            return m_table.Rows[a_row][a_column].ToString();
        }

        public void setItem(string a_column, int a_row, string a_value)
        {
            m_table.Rows[a_row][a_column] = a_value;
        }

        public int indexOfColumn(string a_column)
        {
            return m_table.Columns.IndexOf(a_column);
        }

        /// <summary>
        /// The first row whose item in that column equals the value, or -1.
        /// </summary>
        public int findRowIndex(int a_column, string a_value)
        {
            for (int row = 0; row < m_table.Rows.Count; row++)
            {
                if (m_table.Rows[row][a_column].ToString() == a_value)
                {
                    return row;
                }
            }
            return -1;
        }
    }
}
