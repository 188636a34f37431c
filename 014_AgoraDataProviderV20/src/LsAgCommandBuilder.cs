/*
 * Subclasses the framework's DbCommandBuilder for this provider and hands back the base class's
 * generated update command typed as LsAgCommand20, so callers get the provider's own command class
 * without casting.
 */
using System;
using System.Data.Common;
using System.Data;

namespace Agora.DataProvider.V20
{
    class LsAgCommandBuilder : DbCommandBuilder
    {
        protected override void ApplyParameterInfo(DbParameter parameter, DataRow row, StatementType statementType, bool whereClause)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        protected override string GetParameterName(string parameterName)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        protected override string GetParameterName(int parameterOrdinal)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        protected override string GetParameterPlaceholder(int parameterOrdinal)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        protected override void SetRowUpdatingHandler(DbDataAdapter adapter)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public LsAgCommand20 getUpdateCommand()
        {
            // The explicit cast throws InvalidCastException if the base class returns a command of
            // any other DbCommand type.
            return (LsAgCommand20)base.GetUpdateCommand();
        }

        public LsAgCommand20 getUpdateCommand(bool useColumnsForParameterNames)
        {
            // The flag goes straight to the base class, which then names parameters after column
            // names where it can instead of by ordinal.
            return (LsAgCommand20)base.GetUpdateCommand(useColumnsForParameterNames);
        }


    }
}
