/*
 * Implements SQSLINK, which takes a single string parameter. The parameter is appended to an
 * optional user-defined-object prefix, read from the cell's stored settings, to form an SQS query.
 * ToValue registers that query in the sheet's SQS cache and keeps the returned key for later
 * calls. It then converts the cached result into a protected value whose type becomes ReturnType,
 * which stays Unknown until ToValue has run.
 */
using System;
using Agora.Athena.Datasources;
using Agora.Common.Calculon;
using Agora.Common.Calculon.Calculations;
using System.Text;

namespace Agora.Athena.Functions.SQS
{
    internal class AthenaFunctionSQSLink : FunctionBase
    {
        #region Member Variables
        const string _functionName = "SQSLINK";
        AthenaCell _cell;
        /// <summary>
        /// Changes only inside ToValue, so ReturnType reads Unknown before the first evaluation.
        /// </summary>
        Identities _rtnType = Identities.Unknown;
        /// <summary>
        /// An empty key means no query has been added to the cache yet; SetCacheKey can preset one.
        /// </summary>
        string _sqsCacheKey = ""; 
        
        #endregion

        #region Constructors
        public AthenaFunctionSQSLink(string parameters, ReferenceProviderList providers, AthenaCell cell)
        {
            ResolveParameters(parameters, providers);
            _cell = cell;
            _cell.SetDrillerCell(_cell);

            if (Parameters.Count != 1) throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter.");

            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));
                // Unknown is accepted because a parameter's real type may only be known once it is
                // evaluated; GetSQSQuery checks the type again at that point.
                if ((Parameters[i].ReturnType != Identities.String) &
                    (Parameters[i].ReturnType != Identities.Unknown))
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter " + (i + 1).ToString() + ")"));
            }
        }
        #endregion

        #region Query Execution
        /// <summary>Returns the complete SQS Query.</summary>
        public string GetSQSQuery()
        {
            // Built with index 0, so the key used is "SLK_0". When the retrieved settings hold a
            // UDO, its buffer forms the start of the query.
            AthenaFunctionSQSLinkSettings sets = new AthenaFunctionSQSLinkSettings(0);
            _cell.Retreive(sets);

            StringBuilder query = new StringBuilder();

            if (sets.IsUDO)
            {
                AthenaFormulaSQSUDO udo = sets.UDO;
                udo.ToBuffer(query, _cell);
            }
            switch (Parameters[0].ReturnType)
            {
                case Identities.String:                    
                    query.Append(Parameters[0].ToStringValue());                    
                    break;
                case Identities.Unknown:
                    // For Unknown the parameter is evaluated first and ReturnType is read again,
                    // because evaluation can settle the type. If it is still not String, the same
                    // type error as the default branch is thrown.
                    object h = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.String) query.Append((string)h);
                    else throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 1)");
                    break;
                default: throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 1)");
            }            
            return query.ToString();
        }

        #endregion

        #region Inherited Methods
        
        /// <summary>Sets the cache key. (To gaurrentee reevaluation)</summary>
        public void SetCacheKey(string cacheKey)
        {
            _sqsCacheKey = cacheKey;
        }

        /// <summary>Retunrs a query that represents this object.</summary>
        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        /// <summary>Returns the result of the SQS query.</summary>
        public override object ToValue()
        {
            // A query is added when no key is held yet or the held key is no longer in the cache.
            // Otherwise the cached result is reused without rebuilding the query text.
            if (_sqsCacheKey.Length == 0) _sqsCacheKey = _cell.Sheet.SQSCacheProvider.SQSCache.AddQuery(GetSQSQuery());
            else if (!_cell.Sheet.SQSCacheProvider.SQSCache.HasQuery(_sqsCacheKey)) _sqsCacheKey = _cell.Sheet.SQSCacheProvider.SQSCache.AddQuery(GetSQSQuery());
            AthenaFormulaSQSLinkQueryResult q = _cell.Sheet.SQSCacheProvider.SQSCache.GetResult(_sqsCacheKey);
            // A failed query surfaces as a general exception carrying the cache's error message.
            if (!q.WasSuccessful) throw new Exception(q.ErrorMessage);
            // A null value returns before ContainsSQSQueries is set, so an empty result leaves
            // that flag unchanged.
            if (q.Value == null)
            {
                _rtnType = Identities.String;    // Allow "if empty" functionality.
                return "";
            }
            else _rtnType = AthenaAgoraQueryConvertor.ToReturnType(q.ValueType);
            _cell.ContainsSQSQueries = true;
            // The result's value type is mapped through the convertor into _rtnType above, and the
            // value itself is protected according to that same type.
            return AthenaAgoraQueryConvertor.ProtectReturnValue(q.Value, q.ValueType);
        }

        /// <summary>Resturns the return type of this object.</summary>
        public override Identities ReturnType
        {
            get { return _rtnType; }
        }

        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "SQSLINK(sqsQuery)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the result of an SQS Link query.";
        }
        #endregion
    }
}
