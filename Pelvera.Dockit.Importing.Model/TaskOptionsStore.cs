using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using PropertyInfo = System.Reflection.PropertyInfo;
using System.Xml.Serialization;
using Pelvera.DMS;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Keeps a task's option properties (those its settings class adds to <see cref="TaskBase"/>)
    /// in the task's definition data set: one row per property, its value as XML.
    /// </summary>
    public static class TaskOptionsStore
    {
        const string TableName = "TaskOptions";
        const string NameColumn = "Name";
        const string ValueColumn = "Value";

        public static void AddTable(DataSet dataset)
        {
            DataTable table = new DataTable(TableName);
            table.Columns.Add(NameColumn, typeof(string));
            table.Columns.Add(ValueColumn, typeof(string));
            dataset.Tables.Add(table);
        }

        static PropertyInfo[] OptionProperties(TaskBase task)
        {
            return task.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => p.CanRead && p.CanWrite && p.GetIndexParameters().Length == 0
                            && p.DeclaringType.IsSubclassOf(typeof(TaskBase))
                            && !p.IsDefined(typeof(XmlIgnoreAttribute), true))
                .ToArray();
        }

        /// <summary>Writes the option values into the data set, before the task saves it.</summary>
        public static void Write(TaskBase task)
        {
            DataTable table = task.Dataset.Tables[TableName];
            table.Rows.Clear();
            foreach (PropertyInfo property in OptionProperties(task))
            {
                object value = property.GetValue(task, null);
                if (value == null) { continue; }
                using (StringWriter writer = new StringWriter())
                {
                    new XmlSerializer(property.PropertyType).Serialize(writer, value);
                    table.Rows.Add(property.Name, writer.ToString());
                }
            }
        }

        /// <summary>Sets the option values from the data set, after the task read it.</summary>
        public static void Read(TaskBase task)
        {
            PropertyInfo[] properties = OptionProperties(task);
            foreach (DataRow row in task.Dataset.Tables[TableName].Rows)
            {
                PropertyInfo property = properties.FirstOrDefault(p => p.Name == row[NameColumn] as string);
                if (property == null || row[ValueColumn] == DBNull.Value) { continue; }
                using (StringReader reader = new StringReader((string)row[ValueColumn]))
                {
                    // The job list opens a task with each model's reader in turn, so an option
                    // saved by another model's class of the same name may not fit; it keeps its default.
                    try { property.SetValue(task, new XmlSerializer(property.PropertyType).Deserialize(reader), null); }
                    catch (InvalidOperationException) { }
                }
            }
        }
    }
}
