// Stand-in for the ADODB COM library's Command: a statement with positional (?) parameters,
// run on an open Connection through System.Data.Odbc (inside the connection's transaction).
using System;
using System.Collections.Generic;
using System.Data.Odbc;

namespace ADODB
{
    public enum ParameterDirectionEnum { adParamUnknown = 0, adParamInput = 1 }

    public class ParameterClass
    {
        public string Name { get; set; } = "";
        public DataTypeEnum Type { get; set; }
        public ParameterDirectionEnum Direction { get; set; } = ParameterDirectionEnum.adParamInput;
        public int Size { get; set; }
        public object Value { get; set; }
    }

    public class CommandClass
    {
        public object ActiveConnection { get; set; }
        public string CommandText { get; set; } = "";
        public List<ParameterClass> Parameters { get; } = new List<ParameterClass>();

        public ParameterClass CreateParameter(string Name = "", DataTypeEnum Type = DataTypeEnum.adEmpty, ParameterDirectionEnum Direction = ParameterDirectionEnum.adParamInput, int Size = 0, object Value = null)
        {
            return new ParameterClass { Name = Name, Type = Type, Direction = Direction, Size = Size, Value = Value };
        }

        /// <summary>
        /// A statement that returns rows gives an open Recordset; any other gives Nothing and sets
        /// RecordsAffected.
        /// </summary>
        public Recordset Execute(out object RecordsAffected)
        {
            var Connection = ActiveConnection as ConnectionClass;
            if (Connection == null) throw new ArgumentException("The command needs an open connection.");
            var Statement = Connection.CreateCommand(CommandText);
            foreach (ParameterClass Item in Parameters)
                Statement.Parameters.Add(new OdbcParameter("@p" + Statement.Parameters.Count, Item.Value ?? DBNull.Value));
            // Rows are expected only when the text starts with SELECT. Real ADO goes by whether
            // the statement actually returns rows, and it gives a closed Recordset instead of null
            // for one that does not.
            if (CommandText.TrimStart().StartsWith("SELECT", StringComparison.OrdinalIgnoreCase))
            {
                var Result = new RecordsetClass();
                Result.ActiveConnection = Connection;
                Result.Fill(Statement);
                RecordsAffected = Result.RecordCount;
                return Result;
            }
            using (Statement) RecordsAffected = Statement.ExecuteNonQuery();
            return null;
        }
    }
}
