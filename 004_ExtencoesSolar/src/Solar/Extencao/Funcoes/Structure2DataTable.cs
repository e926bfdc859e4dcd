using System;
using System.Data;
using System.Linq;
using System.Reflection;

namespace Extencoes_Solar.Solar.Extencao.Funcoes
{
    /// <summary>
    /// Builds a DataTable whose columns are the public properties of T or of each array element.
    /// </summary>
    public class Structure2DataTable<T>
    {
        /// <summary>
        /// This static field is shadowed by the local table in GetDataTable and is not used there.
        /// </summary>
        private static DataTable dt = new DataTable();

        public Structure2DataTable()
        {
        }

        /// <summary>
        /// A null argument throws on GetType. Objects without public properties add no row, so an
        /// empty table is returned.
        /// </summary>
        public static DataTable GetDataTable(T t)
        {
            // Data table object to fill the structures 
            DataTable dt = new DataTable();
            //Get type of incoming class
            Type tp = t.GetType();
            // Check whether the incoming variable is object or array
            if (tp.IsArray)
            {
                Array castToArray = t as Array;
                // Itearte into the array to fill the data
                foreach (var source in castToArray)
                {
                    // Each element's runtime type is read, so arrays of mixed types add the union
                    // of their property names as columns. A null element throws here.
                    tp = source.GetType();
                    // Get properties of the incoming object through reflection
                    var structItems = tp.GetProperties();
                    // to check is there any properties are defined to create columns and fill it 
                    if (structItems.Length > 0)
                    {
                        // Create row for the datatable 
                        DataRow dr = dt.NewRow();
                        // itearte to properties for assigning value to field value by property name
                        foreach (PropertyInfo prop in structItems)
                        {
                            // Define and add the columns into the datatable (single time only)
                            if (!dt.Columns.Contains(prop.Name))
                                dt.Columns.Add(prop.Name, prop.PropertyType);
                            // Assign value to field using the name of the property
                            dr[prop.Name] = prop.GetValue(source);
                        }
                        dt.Rows.Add(dr);
                        // Accepting after each row leaves every row in the Unchanged state.
                        dt.AcceptChanges();
                    }
                }
            }
            else
            {
                // Get properties of the incoming object through reflection
                var structItems = tp.GetProperties();
                // to check is there any properties are defined to create columns and fill it 
                if (structItems.Length > 0)
                {
                    // Create row for the datatable 
                    DataRow dr = dt.NewRow();
                    // itearte to properties for assigning value to field value by property name
                    foreach (PropertyInfo prop in structItems)
                    {
                        // Define and add the columns into the datatable (single time only)
                        if (!dt.Columns.Contains(prop.Name))
                            dt.Columns.Add(prop.Name, prop.PropertyType);
                        // Assign value to field using the name of the property
                        dr[prop.Name] = prop.GetValue(t);
                    }
                    dt.Rows.Add(dr);
                    dt.AcceptChanges();
                }
            }
            return dt;
        }
    }
}
