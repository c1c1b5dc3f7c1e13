/*
 * Manages one SQLite database file and runs SQL text against it. InitializeDatabase must be called
 * first: it builds the file path, creates the file if it is absent, and opens the shared
 * connection that ExecuteUpdate and BuildInsertScript both use. BuildInsertScript reads a query's
 * rows and joins them into one string. Every literal fragment of the path and the script comes
 * from GetResourceString, not from inline text.
 */
using System;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Windows.Forms;

namespace DataAccess
{
    internal partial class DatabaseHelper
    {
        /// <summary>
        /// Created empty in the constructor and reused by every call, so its connection string
        /// changes when InitializeDatabase is called again.
        /// </summary>
        private SQLiteConnection connection;

        public DatabaseHelper()
        {
            RegisterInstance(this);
            connection = new SQLiteConnection();
        }

        public void InitializeDatabase(string name)
        {
            // Closes first because the connection string of an open connection cannot be replaced.
            CloseIfOpen();
            // The path depends on the working directory at call time, not on where the program is
            // installed.
            string path = Directory.GetCurrentDirectory() + GetResourceString(0) + name + GetResourceString(6);
            if (!File.Exists(path))
            {
                SQLiteConnection.CreateFile(path);
            }
            SQLiteConnectionStringBuilder builder = new SQLiteConnectionStringBuilder();
            builder.DataSource = path;
            connection.ConnectionString = builder.ToString();
            connection.Open();
        }

        public void CloseIfOpen()
        {
            if (connection.State == ConnectionState.Open)
            {
                connection.Close();
            }
        }

        /// <summary>
        /// Returns the affected-row count. On any failure, including when the connection was never
        /// opened, it shows the error text and returns 0.
        /// </summary>
        public int ExecuteUpdate(string sql)
        {
            int result = 0;
            using (SQLiteCommand command = new SQLiteCommand(sql, connection))
            {
                try
                {
                    result = command.ExecuteNonQuery();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
            }
            return result;
        }

        public string BuildInsertScript(string sql)
        {
            string result = string.Empty;
            // Fill opens the connection itself if it is closed.
            using (SQLiteDataAdapter adapter = new SQLiteDataAdapter(sql, connection))
            {
                DataTable table = new DataTable();
                adapter.Fill(table);
                string tableName = GetResourceString(16);
                int columnCount = table.Columns.Count;
                int rowCount = table.Rows.Count;
                string values = GetResourceString(28);
                foreach (DataRow row in table.Rows)
                {
                    values += GetResourceString(34);
                    foreach (DataColumn column in table.Columns)
                    {
                        values = string.Concat(new string[]
                        {
                            values,
                            GetResourceString(40),
                            column.ColumnName,
                            GetResourceString(46),
                            row[column].ToString(),
                            GetResourceString(40)
                        });
                        // Columns are compared by reference, so no separator follows the last
                        // column of a row.
                        if (column == table.Columns[columnCount - 1])
                        {
                            continue;
                        }
                        values += GetResourceString(56);
                    }
                    values += GetResourceString(62);
                    // For an empty result this loop never runs, so `rowCount - 1` is never used as
                    // an index.
                    if (row != table.Rows[rowCount - 1])
                    {
                        values += GetResourceString(56);
                    }
                }
                values += GetResourceString(68);
                result = string.Concat(new string[]
                {
                    GetResourceString(74),
                    tableName,
                    GetResourceString(82),
                    values,
                    GetResourceString(62)
                });
            }
            return result;
        }

        /// <summary>
        /// Looks up the fragment stored at this index in the shared string table.
        /// </summary>
        internal static string GetResourceString(int index)
        {
            return ProcessMessages.StringTable.GetString(index);
        }
    }
}
