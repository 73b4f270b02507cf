// Stand-in for the DTM vendor framework: the DTM's description (XMLData\DTMDataModel.xml) as the
// framework reads it: the device parameters, the functions, the hooks and the arguments of each.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;

namespace JALDETO.DtmMainPrototypes
{
    public class CDtmParameter
    {
        public string Name, Item, Default, Unit, Range, Format, Comment;
        public int Flags;
    }

    /// <summary>An argument: bound to a parameter of the store, or a constant value.</summary>
    public class CDtmArgument
    {
        public string Parameter, Value;
    }

    public class CDtmFunction
    {
        public string Name, Factory;
        public List<CDtmArgument> Arguments = new List<CDtmArgument>();
    }

    /// <summary>A framework function that the DTM calls at a moment: Factory is its Class.Method.</summary>
    public class CDtmHook : CDtmFunction
    {
        public string Moment, Parameter;
    }

    public class CDtmDescription
    {
        public Dictionary<string, CDtmParameter> Parameters = new Dictionary<string, CDtmParameter>();
        public List<CDtmFunction> Functions = new List<CDtmFunction>();
        public List<CDtmHook> Hooks = new List<CDtmHook>();

        /// <summary>The value lists (tables named ...Table) by name: each Value's Name, "$" names translated.</summary>
        public Dictionary<string, Dictionary<string, string>> ValueLists = new Dictionary<string, Dictionary<string, string>>();

        /// <summary>Reads the description; "$" names of the value lists are translated from its file of texts in that language (fallback eng).</summary>
        public static CDtmDescription Load(string file, string language)
        {
            var data = new DataSet();
            data.ReadXml(file);
            string texts = Path.ChangeExtension(file, null) + "_" + language + ".xml";
            var translations = new DataSet();
            translations.ReadXml(File.Exists(texts) ? texts : Path.ChangeExtension(file, null) + "_eng.xml");
            var description = new CDtmDescription();
            foreach (DataTable table in data.Tables)
                if (table.TableName.EndsWith("Table"))
                {
                    var list = new Dictionary<string, string>();
                    foreach (DataRow row in table.Rows)
                    {
                        string name = Text(row, "Name");
                        if (name.StartsWith("$"))
                            foreach (DataRow text in translations.Tables[0].Rows)
                                if (Text(text, "Id") == name.Substring(1))
                                    name = Text(text, "Name");
                        if (!list.ContainsKey(Text(row, "Value")))
                            list.Add(Text(row, "Value"), name);
                    }
                    description.ValueLists.Add(table.TableName, list);
                }
            foreach (DataRow row in data.Tables["Parameter"].Rows)
            {
                var parameter = new CDtmParameter
                {
                    Name = Text(row, "Name"), Item = Text(row, "Item"), Default = Text(row, "Default"),
                    Unit = Text(row, "Unit"), Range = Text(row, "Range"), Format = Text(row, "Format"),
                    Comment = Text(row, "Comment")
                };
                int.TryParse(Text(row, "Flags"), out parameter.Flags);
                description.Parameters.Add(parameter.Name, parameter);
            }
            var functions = new Dictionary<string, CDtmFunction>();
            foreach (DataRow row in data.Tables["Function"].Rows)
            {
                var function = new CDtmFunction { Name = Text(row, "Name"), Factory = Text(row, "Factory") };
                functions.Add(function.Name, function);
                description.Functions.Add(function);
            }
            foreach (DataRow row in data.Tables["Hook"].Rows)
            {
                var hook = new CDtmHook
                {
                    Name = Text(row, "Name"), Moment = Text(row, "Moment"), Parameter = Text(row, "Parameter"), Factory = Text(row, "Method")
                };
                functions.Add(hook.Name, hook);
                description.Hooks.Add(hook);
            }
            foreach (DataRow row in data.Tables["Argument"].Rows)
            {
                List<CDtmArgument> list = functions[Text(row, "Function")].Arguments;
                int index = int.Parse(Text(row, "Index"));
                while (list.Count <= index)
                    list.Add(new CDtmArgument { Parameter = "", Value = "" });
                list[index] = new CDtmArgument { Parameter = Text(row, "Parameter"), Value = Text(row, "Value") };
            }
            return description;
        }

        private static string Text(DataRow row, string column)
        {
            return row.Table.Columns.Contains(column) && !row.IsNull(column) ? (string)row[column] : "";
        }
    }
}
