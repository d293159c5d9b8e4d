/*
 * Writes object data into a Microsoft Access database over OLE DB, building INSERT and UPDATE
 * statements from each object's public properties by reflection. The Insert overloads fill in
 * empty lists and maps and end in the six-argument list version. That version shares with Update
 * and GetAccessValues the ignore list and the rename map that GetColumnName applies.
 * GetAccessValues turns an object into a column-to-value dictionary of the shape InsertManually
 * takes. DatabasePath must be set before any database call, since each call opens its own
 * connection from it and closes it on return.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using OleDb;
using System.Reflection;

namespace DataHelper
{
    //http://www.connectionstrings.com/access-2007/
    public class MSAccessHelper
    {
        /// <summary>
        /// File path of the Access database, placed as the Data Source of every connection string
        /// built here.
        /// </summary>
        public string DatabasePath
        {
            get;
            set;
        }


        public void Insert<T>(T item, string tableName)
        {
            // Passing empty lists and maps routes this to the overload that takes a rename map,
            // which wraps the item in a one-element list.
            Insert<T>(item, tableName, new List<String>(), new Dictionary<string, string>());
        }

        public void Insert<T>(T item, string tableName, List<String> ignoreFields)
        {
            List<T> items = new List<T>();
            items.Add(item);

            Insert<T>(items, tableName, ignoreFields, new Dictionary<string, string>(), new Dictionary<string, int>(), new Dictionary<string, object>());
        }

        public void Insert<T>(T item, string tableName, List<String> ignoreFields, Dictionary<string, string> updatedColumnNames)
        {
            List<T> items = new List<T>();
            items.Add(item);

            Insert<T>(items, tableName, ignoreFields, updatedColumnNames, new Dictionary<string, int>(), new Dictionary<string, object>());
        }

        public void Insert<T>(T item, string tableName, List<String> ignoreFields, Dictionary<string, string> updatedColumnNames, Dictionary<string, object> newStaticColumns)
        {
            List<T> items = new List<T>();
            items.Add(item);

            Insert<T>(items, tableName, ignoreFields, updatedColumnNames, new Dictionary<string, int>(), newStaticColumns);
        }


        public void Insert<T>(List<T> items, string tableName)
        {
            Insert<T>(items, tableName, new List<String>(), new Dictionary<string, string>());
        }

        public void Insert<T>(List<T> items, string tableName, List<String> ignoreFields)
        {
            Insert<T>(items, tableName, ignoreFields, new Dictionary<string, string>(), new Dictionary<string, int>(), new Dictionary<string, object>());
        }

        public void Insert<T>(List<T> items, string tableName, List<String> ignoreFields, Dictionary<string, string> updatedColumnNames)
        {
            Insert<T>(items, tableName, ignoreFields, updatedColumnNames, new Dictionary<string, int>(), new Dictionary<string, object>());
        }

        /// <summary>
        /// Builds one INSERT text from the first item's runtime type and reuses it for every item,
        /// so all items must carry the same properties. Column order is non-ignored properties in
        /// reflection order, with each list property expanded in place, then the static columns.
        /// Parameters are added later in that same order, which matters because OLE DB binds
        /// placeholders by position, not by name. An empty list returns without opening a
        /// connection.
        /// </summary>
        public void Insert<T>(List<T> items, string tableName, List<String> ignoreFields, Dictionary<string, string> updatedColumnNames, Dictionary<string, int> listTypeColumns, Dictionary<string, object> newStaticColumns)
        {
            if (items.Any())
            {
                Type objType = items.First().GetType();

                PropertyInfo[] properties = objType.GetProperties();

                List<String> bindColumns = new List<String>();
                List<String> bindParameters = new List<String>();
                int index;
                foreach (PropertyInfo prop in properties)
                {
                    if (!ignoreFields.Contains(prop.Name))
                    {
                        // check if property is a list
                        if (listTypeColumns.ContainsKey(prop.Name))
                        {
                            // A list property Scores with a count of 3 yields [Scores1], [Scores2]
                            // and [Scores3]; these names never pass through the rename map.
                            for (index = 1; index <= listTypeColumns[prop.Name]; index++)
                            {
                                // separate list property to multiple columns
                                bindColumns.Add("[" + prop.Name + index + "]");
                                bindParameters.Add("@" + prop.Name + index);
                            }
                        }
                        else
                        {
                            string bindColumn = GetColumnName(prop.Name, updatedColumnNames);

                            bindColumns.Add("[" + bindColumn + "]");
                            bindParameters.Add("@" + bindColumn);
                        }
                    }
                }

                // Static columns carry the same value for every row and come after all property
                // columns.
                if (newStaticColumns.Any())
                {
                    foreach (string columnName in newStaticColumns.Keys)
                    {
                        bindColumns.Add("[" + columnName + "]");
                        bindParameters.Add("@" + columnName);
                    }
                }

                // Only the values are parameters; the table and column names are joined into the
                // text as given.
                string sql = string.Format("INSERT INTO {0} ({1}) VALUES({2})", tableName, string.Join(", ", bindColumns), string.Join(", ", bindParameters));

                using (OleDbConnection connection = new OleDbConnection(string.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0}", DatabasePath)))
                using (OleDbCommand cmd = new OleDbCommand())
                {

                    connection.Open();

                    cmd.Connection = connection;

                    // Rows go one at a time on one open connection with no transaction, so an
                    // exception partway through leaves the earlier rows inserted.
                    foreach (T activity in items)
                    {

                        cmd.CommandText = sql;

                        foreach (PropertyInfo prop in properties)
                        {
                            if (!ignoreFields.Contains(prop.Name))
                            {
                                // check if property is a list
                                if (listTypeColumns.ContainsKey(prop.Name))
                                {
                                    // The list must be non-null and hold at least as many elements
                                    // as the configured count, or the indexing throws. Blank
                                    // entries are sent as 0m; the item's own list is not changed.
                                    var subItems = (System.Collections.IList)prop.GetValue(activity, null);
                                    // Element 0 binds to the parameter with suffix 1, matching the
                                    // one-based names built above.
                                    for (index = 0; index < listTypeColumns[prop.Name]; index++)
                                    {
                                        object subValue = subItems[index];
                                        if (subValue == null || string.IsNullOrWhiteSpace(subValue.ToString()))
                                        {
                                            subValue = 0m;
                                        }

                                        cmd.Parameters.AddWithValue("@" + prop.Name + (index + 1), subValue);
                                    }
                                }
                                else
                                {
                                    string bindColumn = GetColumnName(prop.Name, updatedColumnNames);

                                    var propValue = prop.GetValue(activity, null);
                                    // A null or whitespace-only value becomes 0 when
                                    // ConvertType.IsNumericType accepts the property type,
                                    // otherwise string.Empty; a string of spaces is therefore sent
                                    // as string.Empty.
                                    if (propValue == null || string.IsNullOrWhiteSpace(propValue.ToString()))
                                    {
                                        if (ConvertType.IsNumericType(prop.PropertyType))
                                        {
                                            propValue = 0;
                                        }
                                        else
                                        {
                                            propValue = string.Empty;
                                        }
                                    }

                                    cmd.Parameters.AddWithValue("@" + bindColumn, propValue);
                                }
                            }
                        }

                        if (newStaticColumns.Any())
                        {
                            foreach (var newStaticColumn in newStaticColumns)
                            {
                                cmd.Parameters.AddWithValue("@" + newStaticColumn.Key, newStaticColumn.Value);
                            }
                        }

                        cmd.ExecuteNonQuery();
                        // Clearing lets the next item start from an empty parameter list; without
                        // it, parameters would pile up and positional binding would pick up the
                        // previous item's values.
                        cmd.Parameters.Clear();
                    }
                }
            }
        }


        /// <summary>
        /// Sets each non-ignored property whose value is not null on the row whose pkName column
        /// equals pkValue. changedValues overrides values by property name, not by column name, and
        /// mapping a property to null there drops it from the SET list. The key parameter is added
        /// after the SET parameters because its placeholder is the last one in the text.
        /// </summary>
        public void Update<T>(T item, string tableName, string pkName, int pkValue, List<String> ignoreFields, Dictionary<string, string> updatedColumnNames, Dictionary<string, object> changedValues)
        {
            Type objType = item.GetType();

            PropertyInfo[] properties = objType.GetProperties();

            using (OleDbConnection connection = new OleDbConnection(string.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0}", DatabasePath)))
            {
                connection.Open();

                using (OleDbCommand cmd = new OleDbCommand())
                {
                    cmd.Connection = connection;

                    List<string> bindColumns = new List<string>();
                    foreach (PropertyInfo prop in properties)
                    {
                        if (!ignoreFields.Contains(prop.Name))
                        {
                            object propValue = prop.GetValue(item, null);
                            if (changedValues.Keys.Contains(prop.Name))
                            {
                                propValue = changedValues[prop.Name];
                            }

                            if (propValue != null)
                            {
                                string bindColumn = GetColumnName(prop.Name, updatedColumnNames);

                                bindColumns.Add(string.Format(" [{0}] = @{0} ", bindColumn));
                                cmd.Parameters.AddWithValue("@" + bindColumn, propValue);
                            }
                        }
                    }

                    cmd.Parameters.AddWithValue("@" + pkName, pkValue);

                    cmd.CommandText = string.Format("UPDATE {0} SET {1} WHERE {2} = @{2}", tableName, string.Join(",", bindColumns), pkName);
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// There is no WHERE clause, so the statement writes value into columnName on every row of
        /// the table.
        /// </summary>
        public void UpdateSingleColumn(string tableName, string columnName, Object value)
        {
            using (OleDbConnection connection = new OleDbConnection(string.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0}", DatabasePath)))
            {
                connection.Open();

                using (OleDbCommand cmd = new OleDbCommand())
                {
                    cmd.Connection = connection;

                    cmd.CommandText = string.Format("UPDATE {0} SET {1} = @{1}", tableName, columnName);

                    cmd.Parameters.AddWithValue("@" + columnName, value);

                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Returns the mapped name when the property has an entry, else the property name; with
        /// {FirstName: First_Name}, FirstName gives First_Name and LastName stays LastName.
        /// </summary>
        private static string GetColumnName(string name, Dictionary<string, string> updatedColumnNames)
        {
            string bindColumn = name;
            if (updatedColumnNames.ContainsKey(bindColumn))
            {
                bindColumn = updatedColumnNames[bindColumn];
            }
            return bindColumn;
        }

        /// <summary>
        /// Each dictionary becomes its own INSERT, with columns in the dictionary's enumeration
        /// order. Empty dictionaries are skipped, and null or whitespace-only values are left out
        /// of the statement, so the column set can differ between rows. The column and parameter
        /// for a pair are added in one step, which keeps the positional order OLE DB needs.
        /// </summary>
        public void InsertManually(string tableName, List<Dictionary<string, object>> values)
        {
            if (values.Any())
            {
                using (OleDbConnection connection = new OleDbConnection(string.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0}", DatabasePath)))
                using (OleDbCommand cmd = new OleDbCommand())
                {

                    connection.Open();

                    cmd.Connection = connection;

                    foreach (Dictionary<string, object> value in values)
                    {
                        if (value.Any())
                        {
                            List<String> bindColumns = new List<String>();
                            List<String> bindParameters = new List<String>();

                            foreach (KeyValuePair<string, object> pair in value)
                            {
                                object propValue = pair.Value;
                                string colName = pair.Key;

                                if (propValue != null && !string.IsNullOrWhiteSpace(propValue.ToString()))
                                {
                                    bindColumns.Add("[" + colName + "]");
                                    bindParameters.Add("@" + colName);
                                    cmd.Parameters.AddWithValue("@" + colName, propValue);
                                }
                            }

                            cmd.CommandText = string.Format("INSERT INTO {0} ({1}) VALUES({2})", tableName, string.Join(", ", bindColumns), string.Join(", ", bindParameters));
                            cmd.ExecuteNonQuery();
                            // Clears this row's parameters before the next dictionary builds its
                            // own.
                            cmd.Parameters.Clear();
                        }
                    }
                }
            }
        }

        public void InsertManually(string tableName, Dictionary<string, object> values)
        {
            InsertManually(tableName, new List<Dictionary<string, object>> { values });
        }

        public static Dictionary<string, object> GetAccessValues<T>(T item)
        {
            return GetAccessValues<T>(item, new List<String>(), new Dictionary<string, string>());
        }

        public static Dictionary<string, object> GetAccessValues<T>(T item, List<String> ignoreFields)
        {
            return GetAccessValues<T>(item, ignoreFields, new Dictionary<string, string>());
        }

        /// <summary>
        /// Collects non-ignored, non-null property values keyed by their mapped column name,
        /// without the blank-to-default swap that Insert does; two properties mapped to one name
        /// make Add throw.
        /// </summary>
        public static Dictionary<string, object> GetAccessValues<T>(T item, List<String> ignoreFields, Dictionary<string, string> updatedColumnNames)
        {
            Dictionary<string, object> retval = new Dictionary<string, object>();

            Type objType = item.GetType();

            PropertyInfo[] properties = objType.GetProperties();

            foreach (PropertyInfo prop in properties)
            {
                if (!ignoreFields.Contains(prop.Name))
                {
                    object propValue = prop.GetValue(item, null);

                    if (propValue != null)
                    {
                        string bindColumn = GetColumnName(prop.Name, updatedColumnNames);

                        retval.Add(bindColumn, propValue);
                    }
                }
            }
            return retval;
        }
    }
}
