/*
 * Builds an auto-filter lookup description for a sheet cell whose formula runs a query driven by
 * another cell or by a prompt. CreateAFL makes a factory that holds the driver and its current
 * value as text. ExtractCellInformation then resolves the cell's formula with the factory itself
 * as reference provider, so the ResolveReference and ResolveFunction callbacks number every
 * reference, note which one is the driver and capture the first SQSLink or SQSReport function seen
 * after it. The query text is rebuilt with the driver marked and sent to the engine to find the
 * filtered field. The engine's lookup details are then decoded into a list, period or hierarchy
 * result. The constructors are private, so each factory comes from a CreateAFL call and serves
 * that one extraction.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Agora.Athena.Datasources;
using Agora.Common.Calculon;
using Agora.Athena.Connections;
using Agora.Athena.Functions.SQS;
using Agora.Athena.References;
using Agora.Athena.AutoFilterLookups.AutoFilterLookupResults;
using Agora.Engine;
using Agora.Gateway;
using csAgora = Agora.Gateway.csAgora;

namespace Agora.Athena.AutoFilterLookups
{
    /// <summary>
    /// Implements ReferenceProvider so it can sit in the provider list during formula resolution;
    /// every request is passed on to the cell's sheet, and the factory only watches the results.
    /// </summary>
    public class AthenaAFLFactory : ReferenceProvider
    {
        /// <summary>
        /// Tells ResolveReference which kind of reference can match the driver: cell and
        /// named-range references for Cell, prompt references for Prompt.
        /// </summary>
        private enum DriverSourceTypes
        {
            Cell,
            Prompt
        };

        /// <summary>
        /// Set once by ResolveFunction; after that, both callbacks stop recording references and
        /// functions.
        /// </summary>
        private bool _foundSQSBasedQuery;
        /// <summary>
        /// Set when a resolved reference matches the driver; ResolveFunction captures a query only
        /// once this is true.
        /// </summary>
        private bool _foundDriverSource;
        private Calculatable _sqsBasedQuery;
        private CalculationReference _sqsQueryReference;
        private AthenaCell _cell;
        private AthenaCell _driverSourceCell;
        private AthenaPrompt _driverSourcePrompt;
        private DriverSourceTypes _driverSourceType;
        /// <summary>
        /// Number of references recorded so far and also the next key for _referenceValues, so the
        /// keys run from 0 to _referenceCounter - 1 without gaps.
        /// </summary>
        private int _referenceCounter;
        /// <summary>
        /// Key of the driver's reference; when the driver is referenced more than once, the last
        /// match wins because each match overwrites it.
        /// </summary>
        private int _referenceIndex;
        /// <summary>
        /// Driver value as text, later compared with the two filter values the engine reports in
        /// order to tell a From driver from a To driver.
        /// </summary>
        private string _currentValue;
        private bool _isDrivenByFromValue;
        /// <summary>
        /// Maps each reference number to "value|::|code", for example 2 -&gt; "K004889|::|B3" for a
        /// cell B3 holding K004889.
        /// </summary>
        private Dictionary<int, string> _referenceValues = new Dictionary<int,string>();

        /// <summary>
        /// Prompt-driven entry point: isDrivenByFromValue selects which of the prompt's two current
        /// values is matched against the query.
        /// </summary>
        public static AthenaAFLResult CreateAFL(AthenaCell cell,AthenaPrompt source, bool isDrivenByFromValue)
        {
            AthenaAFLFactory factory = new AthenaAFLFactory(cell, source, isDrivenByFromValue);
            
            return(factory.ExtractCellInformation());
        }

        /// <summary>
        /// Cell-driven entry point: the source cell's value, turned into a string, is the value
        /// matched against the query.
        /// </summary>
        public static AthenaAFLResult CreateAFL(AthenaCell cell,AthenaCell source)
        {
            AthenaAFLFactory factory = new AthenaAFLFactory(cell, source);
            
            return(factory.ExtractCellInformation());
        }
        
        /// <summary>
        /// For a prompt, the From or To value becomes _currentValue; the driver type decides which
        /// reference types ResolveReference will compare.
        /// </summary>
        private AthenaAFLFactory(AthenaCell cell,AthenaPrompt source,bool isDrivenByFromValue) 
        {
            _cell = cell;
            _isDrivenByFromValue = isDrivenByFromValue;
            _driverSourceType = DriverSourceTypes.Prompt;
            _driverSourcePrompt = source;
            
            if (isDrivenByFromValue)
            {
                _currentValue = source.CurrentValueFrom;
            }
            else
            {
                _currentValue = source.CurrentValueTo;
            }
        }

        private AthenaAFLFactory(AthenaCell cell, AthenaCell source)
        {
            _cell = cell;
            _driverSourceType = DriverSourceTypes.Cell;
            _driverSourceCell = source;
            _currentValue = source.GetValue().ToString();
        }

        /// <summary>
        /// Resolves the formula to gather the reference data, rebuilds the query text, then asks
        /// the engine for the grouping and lookup data that go into the result. Every failure is
        /// raised as an Exception with a message. The engine connection is handed back in the
        /// finally block on both success and failure.
        /// </summary>
        internal AthenaAFLResult ExtractCellInformation()
        {
            string formula = _cell.Formula;
            string sqlQuery = "";
            
            try
            {
                // Resolving the formula is what drives the ResolveReference and ResolveFunction
                // callbacks below, which fill the fields used next; any error is rethrown with a
                // prefix and the inner message.
                Factory.ResolveCalculation(formula, new ReferenceProviderList(this));
            }
            
            catch(Exception err)
            {
                throw new Exception("Formula could not be resolved for referenced cell - " + err.Message);
            }

            // Both a query function and a reference to the driver are required; without them there
            // is no query text to inspect.
            if (_foundSQSBasedQuery == false) throw new Exception("Could not find a valid SQS based query in the formula");
            if (_foundDriverSource == false) throw new Exception("Could not find reference to driver cell in the query");
            
            // sqlQuery takes the evaluated first parameter, the real SQL with values filled in,
            // while formula takes its display text, which still holds one placeholder per recorded
            // reference.
            sqlQuery = _sqsBasedQuery.Parameters[0].ToValue().ToString();
                        
            formula = _sqsBasedQuery.Parameters[0].Display();

            // Each placeholder, a reference number wrapped in null characters, is replaced by its
            // recorded "value|::|code" plus a closing "|::|". The driver's entry also gets
            // "@PARAM|" placed before its code. Example: entry 0 "K1|::|B3" as the driver gives
            // "K1|::|@PARAM|B3|::|", while entry 1 "X|::|C4" gives "X|::|C4|::|".
            for (int i = 0; i < _referenceCounter; i++)
            {
                if (i == _referenceIndex)
                {
                    formula = formula.Replace("\0" + i + "\0", _referenceValues[i].Replace("|::|","|::|@PARAM|")+"|::|");
                }
                else
                {
                    formula = formula.Replace("\0" + i + "\0", _referenceValues[i]+"|::|");
                }
            }

            // Removes the string-concatenation joins and then the outer quotes. For example,
            // "SELECT a WHERE b='" & K1|::|@PARAM|B3|::| & "'" becomes SELECT a WHERE
            // b='K1|::|@PARAM|B3|::|'.
            formula = formula.Replace("\" & ", "");
            formula = formula.Replace(" & \"", "");
            formula = formula.Substring(1,formula.Length-2);

            // The query text has been taken, so the references captured during resolution are no
            // longer needed.
            _sqsQueryReference = null;
            _sqsBasedQuery = null;

            // Declared outside the try block so the finally block can hand the connection back.
            AthenaAgoraEngineConnection connection = null;

            try
            {
                // The connection is chosen by the sheet's SQS user name; Connect and then Logon
                // must both succeed, and each failure throws with the connection's error text.
                connection = AthenaConnectionManager.Instance.GetEngineConnection(_cell.Sheet.SQSCacheProvider.SQSUserName);

                if (connection.Connect() == false) throw new Exception("Failed to Connect to Engine - " + connection.ConnectionError);

                if (connection.Logon(_cell.Sheet.SQSCacheProvider.SQSUserName, _cell.Sheet.SQSCacheProvider.SQSPassword) == false)
                {
                    throw new Exception("Failed to Logon To Engine - " + connection.LogonError + " - " + connection.LogonDevError);
                }

                csDtoQuerySqlList queryList = new csDtoQuerySqlList();

                // The marked query is passed alone; the engine uses "@PARAM|" and "|::|" to find
                // the marked value. Only Item[0] of the grouping it returns is read from here on.
                queryList.AbortOnErrors = false;
                queryList.Add(formula);

                csDtoQueryLookupSQLGroupingList grouplist = connection.Engine.Fenteno.Query.LookupSQLGrouping(ref queryList,"@PARAM|","|::|");
              
                if (grouplist == null) throw new Exception("Failed to find sql grouping");

                // The driver is the From side when its value equals filter value 0 and the To side
                // when it equals filter value 1. A value that matches neither is rejected.
                if (grouplist.Item[0].FilterValue[0].Equals(_currentValue))
                {
                    _isDrivenByFromValue = true;
                }
                else if (grouplist.Item[0].FilterValue[1].Equals(_currentValue))
                {
                    _isDrivenByFromValue = false;
                }
                else
                {
                    throw new Exception("Partial Lookups Are Not Supported");
                }

                csDtoQueryFeedBackList list;

                AthenaAFLResult result;
                csDtoLookup lookup = null;

                // A superfield lookup takes its values from the product's superfield list, not
                // from a field lookup, so the product and table are read straight from the query
                // text.
                if (grouplist.Item[0].IsSuperField)
                {
                    // Pull the product and table code out
                    int startPos = formula.ToLower().LastIndexOf("from [");

                    // The search uses the lowercased text so FROM matches in any case. For
                    // example, "from [P1.T1]" gives productCode "P1" and tableCode "T1": the name
                    // between the bracket and the first dot, and the rest after it.
                    if (startPos == -1) throw new Exception("Cannot find product code");

                    int endPos = formula.IndexOf("]", startPos);

                    if (endPos == -1) throw new Exception("Cannot find product code");

                    String productCode = formula.Substring(startPos + 6, endPos - startPos - 6);

                    String tableCode = productCode.Substring(productCode.IndexOf(".") + 1);

                    productCode = productCode.Substring(0, productCode.IndexOf("."));

                    if (productCode.Length == 0) throw new Exception("Cannot find product code");

                    csDtoQuerySuperFieldValueList supfieldList = new csDtoQuerySuperFieldValueList();

                    list = connection.Engine.Fenteno.Query.SuperFieldValuesGet(productCode, ref supfieldList);

                    // A feedback list that has items reports an engine error; its first message is
                    // passed on in the exception. The checks that follow work the same way.
                    if (list.Item != null && list.Item.Length > 0) throw new Exception("Failed to get superfield list - " + list.Item[0].UserMessage + ", " + list.Item[0].DeveloperMessage);

                    result = DecodeSuperFieldList(supfieldList, grouplist.Item[0].CodePath);
                    result.ProductCode = productCode;
                    result.TableCode = tableCode;
                    result.Title = "Lookup";
                    // A superfield lookup is always single-select; the selection-mode block
                    // further down is skipped for superfields.
                    result.SelectionMode = csDtoLookup.LS_LOOKUP_SELECT_MODE.IS_SINGLE;
                }
                else
                {
                    // The evaluated SQL, not the marked text, is turned into a query item, and the
                    // lookup for the grouping's code path is fetched against that item.
                    csDtoQueryItem wsqQuery = new csDtoQueryItem();
                    lookup = new csDtoLookup();

                    list = connection.Engine.Fenteno.Query.ConvertSQLToQuery(sqlQuery, ref wsqQuery);
                
                    if (list.Item != null && list.Item.Length > 0) throw new Exception("Failed to convert SQL into Query Item - " + list.Item[0].UserMessage + ", " + list.Item[0].DeveloperMessage);

                    list = connection.Engine.Fenteno.Query.FieldLookupGet(wsqQuery, grouplist.Item[0].CodePath, ref lookup);

                    if (list.Item != null && list.Item.Length > 0) throw new Exception("Failed to convert SQL into Query Item - " + list.Item[0].UserMessage + ", " + list.Item[0].DeveloperMessage);

                    // Dynamic lists, periods and dynamic hierarchies are decoded; any other lookup
                    // category is rejected.
                    switch(lookup.Category)
                    {
                        case csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST:
                            result = DecodeDynamicList(lookup.Details as csDtoLookupDynamicList);
                            break;
                        
                        case csDtoLookup.LS_LOOKUP_CATEGORY.IS_PERIOD:
                            result = DecodePeriod(lookup.Details as csDtoLookupPeriodList);
                            break;

                        case csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY:
                            // For a hierarchy, filter value 0 is the selected path that
                            // DecodeHierarchy walks down and expands.
                            result =DecodeHierarchy(lookup.Details as csDtoLookupHierarchyList,grouplist.Item[0].FilterValue[0],connection.Engine,grouplist.Item[0].CodePath,wsqQuery.ProductCode,wsqQuery.TableCode);
                            break;
                        
                        default:
                           throw new Exception("Lookup type '" + lookup.Category.ToString() + "' is not supported");
                    }

                    result.ProductCode = wsqQuery.ProductCode;
                    result.TableCode = wsqQuery.TableCode;
                    result.Title = lookup.Title;
                }

                // These fields come from the grouping and are set for both branches, overwriting
                // nothing set earlier.
                result.DataType = grouplist.Item[0].DataType;
                result.LookupCodePath = grouplist.Item[0].CodePath;
                result.IsManditory = grouplist.Item[0].IsManditory;
                result.IsSuperField = grouplist.Item[0].IsSuperField;
                result.CurrentValueFrom = grouplist.Item[0].FilterValue[0];
                result.CurrentValueTo = grouplist.Item[0].FilterValue[1];
                result.CurrentReferenceFrom = grouplist.Item[0].Tag[0];
                result.CurrentReferenceTo = grouplist.Item[0].Tag[1];

                if (!grouplist.Item[0].IsSuperField)
                {
                    // From Supports List Of Values So OverRide List Mode If The Cell Contains A Reference To The Cells Value
                    // Not The Dupicate Attribute Code - Example : FROM CAST('K004889' AS CHAR)

                    if (result.CurrentReferenceFrom == result.CurrentReferenceTo || result.CurrentReferenceTo.Length == 0)
                    {
                        result.SelectionMode = csDtoLookup.LS_LOOKUP_SELECT_MODE.IS_SINGLE;
                    }
                    else
                    {
                        // lookup is set whenever this line runs, because only the non-superfield
                        // branch assigns it and only that branch reaches here.
                        result.SelectionMode = lookup.SelectionMode;
                    }
                }

                return result;
            }
            finally
            {
                AthenaConnectionManager.Instance.ReturnEngineConnection(connection);
            }
          }
        
        /// <summary>
        /// Copies every engine hierarchy item into RootItems as a flat list, then walks the
        /// selected path. A trailing % sets IncludeDescendants and is dropped before the split. For
        /// example, "\A\B%" splits into "", "A", "B": root "A" is found and then expanded to reach
        /// "B". Any failure during the walk is swallowed, so the result keeps the roots plus
        /// whatever was expanded before the failure.
        /// </summary>
        private AthenaAFLDynamicHierarchyResult DecodeHierarchy(csDtoLookupHierarchyList list, string selectedPath, csAgora oAgora, string codePath, string productCode, string tableCode)
        {
            AthenaAFLDynamicHierarchyResult result = new AthenaAFLDynamicHierarchyResult();
       
            result.IncludeDescendants = selectedPath.EndsWith("%");
        
            AthenaAFLDynamicHierarchyItem item;

            for (int i = 0; i < list.Item.Length; i++)
            {
                item = new AthenaAFLDynamicHierarchyItem();
                item.ChildCode = list.Item[i].ChildCode;
                item.Category = list.Item[i].Category;
                item.Depth = list.Item[i].Depth;
                item.Description = list.Item[i].Value[0];
                item.FilterCode = list.Item[i].FilterCode;
                item.ID = list.Item[i].ID;
                item.ParentCode = list.Item[i].ParentCode;
                item.ParentID = list.Item[i].ParentID;
                result.RootItems.Add(item);
            }

            try
            {
                string[] paths;
                
                if (result.IncludeDescendants)
                {
                    string path = selectedPath.Substring(0, selectedPath.Length - 1);
                    paths = path.Split(new char[] { '\\' });
                }
                else
                {
                    paths = selectedPath.Split(new char[] { '\\' });
                }

                // Segment 0 is skipped; with a leading backslash it is empty. Only segment 1 is
                // searched among the roots, and each later segment expands the node found before
                // it.
                item = result.Find(paths[1]);

                for (int i = 2; i < paths.Length; i++)
                {
                    item = item.Expand(paths[i],oAgora,codePath, productCode, tableCode);
                }
            }
            catch(Exception)
            {
            }

            return result;
        }

        /// <summary>
        /// Copies the current period settings and then the calculation-type, reporting-code and
        /// period-value lists item by item into the result.
        /// </summary>
        private AthenaAFLPeriodResult DecodePeriod(csDtoLookupPeriodList list)
        {
            AthenaAFLPeriodResult result = new AthenaAFLPeriodResult();
            
            result.AllowZeroPeriod = list.Current.AllowZeroPeriods;
            result.CalcType = list.Current.CalType;
            result.CurrentPeriod = list.Current.CurrentPeriod;
            result.FromValue = list.Current.FromValue;
            result.FromValueDisplay = list.Current.FromValueDisplay;
            result.MaxPeriods = list.Current.MaxPeriods;
            result.Plus1 = list.Current.Plus1;
            result.Plus2 = list.Current.Plus2;
            result.ReportingPeriodCode = list.Current.ReportingPeriodCode;
            result.ToValue = list.Current.ToValue;
            result.ToValueDisplay = list.Current.ToValueDisplay;

            AthenaAFLPeriodCalcType calcType;
            
            for (int i = 0; i < list.CalTypes.Item.Length; i++)
            {
                calcType = new AthenaAFLPeriodCalcType();
                calcType.Code = list.CalTypes.Item[i].Code;
                calcType.Description = list.CalTypes.Item[i].Description;
                calcType.IsPlus1Visible = list.CalTypes.Item[i].Plus1Visible;
                calcType.IsPlus2Visible = list.CalTypes.Item[i].Plus2Visible;
                calcType.IsPlus3Visible = list.CalTypes.Item[i].Plus3Visible;
                calcType.SelectionMode = list.CalTypes.Item[i].SelectionMode;
                result.CalculationTypes.Add(calcType);
            }

            AthenaAFLPeriodReportingCode reportingCode;

            for (int i = 0; i < list.ReportingCodes.Item.Length; i++)
            {
                reportingCode = new AthenaAFLPeriodReportingCode();
                reportingCode.Code = list.ReportingCodes.Item[i].Code;
                reportingCode.CurrentPeriod = list.ReportingCodes.Item[i].CurrentPeriod;
                reportingCode.CurrentPeriodDisplay = list.ReportingCodes.Item[i].CurrentPeriodDisplay;
                result.ReportingCodes.Add(reportingCode);
            }

            AthenaAFLPeriodValueItem value;

            for (int i = 0; i < list.ValueList.Item.Length; i++)
            {
                value = new AthenaAFLPeriodValueItem();
                value.Period = list.ValueList.Item[i].Period;
                value.PeriodDisplay = list.ValueList.Item[i].PeriodDisplay;
                result.PeriodValues.Add(value);
            }

            return result;
        }

        /// <summary>
        /// Superfield values have no column layout of their own, so two fixed columns are used.
        /// Only entries whose CodePath equals the grouping's path are kept, and each entry's Code
        /// serves as both its filter code and its first column.
        /// </summary>
        private AthenaAFLDynamicListResult DecodeSuperFieldList(csDtoQuerySuperFieldValueList list, string codePath)
        {
            AthenaAFLDynamicListResult result = new AthenaAFLDynamicListResult();

            result.Columns.Add(new AthenaAFLListColumn("Code", 1250));
            result.Columns.Add(new AthenaAFLListColumn("Description", 4250));

            for (int i = 0; i < list.Item.Length; i++)
            {
                if (list.Item[i].CodePath.Equals(codePath))
                {
                    result.Items.Add(new AthenaAFLListItem(list.Item[i].Code, new string[] { list.Item[i].Code, list.Item[i].Description }));
                }
            }

            return result;
        }

        /// <summary>
        /// Copies the engine's column descriptions and widths, then each item's filter code and
        /// value array, keeping their order.
        /// </summary>
        private AthenaAFLDynamicListResult DecodeDynamicList(csDtoLookupDynamicList list)
        {
           AthenaAFLDynamicListResult result = new AthenaAFLDynamicListResult();

            for (int i = 0; i < list.Columns.Item.Length; i++)
            {
                result.Columns.Add(new AthenaAFLListColumn(list.Columns.Item[i].Description, list.Columns.Item[i].Width));
            }

            for (int i = 0; i < list.Item.Length; i++)
            {
                result.Items.Add(new AthenaAFLListItem(list.Item[i].FilterCode, list.Item[i].Value));
            }

           return result;
        }

        #region ReferenceProvider Functions

        /// <summary>
        /// Boolean, date and string literals are passed on unchanged to the sheet.
        /// </summary>
        public Object ResolveBool(bool value, ref Identities returnType, ref bool wasHandled)
        {
            return _cell.Sheet.ResolveBool(value, ref returnType, ref wasHandled);
        }

        public Object ResolveDate(DateTime value, ref Identities returnType, ref bool wasHandled)
        {
            return _cell.Sheet.ResolveDate(value, ref returnType, ref wasHandled);
        }

        /// <summary>
        /// The sheet is told which cell is being resolved before each call is passed on. A query
        /// function is captured only once the driver has been seen and only while none has been
        /// captured yet, so the first SQSLink or SQSReport resolved after the driver is kept.
        /// </summary>
        public Calculatable ResolveFunction(string functionName, string parameters, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender)
        {
            _cell.Sheet.SetSettingCell(_cell);

            Calculatable calcable = _cell.Sheet.ResolveFunction(functionName, parameters, ref wasResolved, providers, sender);

            if (_foundSQSBasedQuery == false)
            {
                if (wasResolved && _foundDriverSource)
                {
                    // We want the function closest to the driver value, so we cannot back up once we have found something
                
                    if (calcable.GetType() == typeof(AthenaFunctionSQSLink))
                    {
                        _foundSQSBasedQuery = true;
                        _sqsBasedQuery = calcable;
                    }
                    else if (calcable.GetType() == typeof(AthenaFunctionSQSReport))
                    {
                        _foundSQSBasedQuery = true;
                        _sqsBasedQuery = calcable;
                    }
                }
            }

            return calcable;
        }

        /// <summary>
        /// Until a query function is captured, each resolved reference of the driver's kind is
        /// numbered, stored as "value|::|code" and switched to index mode under its number. A
        /// reference matching the driver also records its number as _referenceIndex.
        /// </summary>
        public CalculationReference ResolveReference(string code, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender)
        {
            _cell.Sheet.SetSettingCell(_cell);

            CalculationReference reference = _cell.Sheet.ResolveReference(code, ref wasResolved, providers, sender);
           
            if (_foundSQSBasedQuery == false)
            {
                if (wasResolved)
                {
                    switch (_driverSourceType)
                    {
                        case DriverSourceTypes.Cell:
                
                            // A cell reference matches when its cell equals the driver cell. Every
                            // cell reference is recorded, not only the driver, so all placeholders
                            // can be filled later.
                            if (reference.GetType() == typeof(AthenaReferenceCell))
                            {
                                if ((reference as AthenaReferenceCell).Cell.Equals(_driverSourceCell))
                                {
                                    _foundDriverSource = true;
                                    _sqsQueryReference = reference;
                                    _referenceIndex = _referenceCounter;
                                }

                                _referenceValues.Add(_referenceCounter, reference.ToValue().ToString()+"|::|"+code);
                                (reference as AthenaReferenceCell).SetIndexMode(_referenceCounter);
                                _referenceCounter++;
                            }
                            else if (reference.GetType() == typeof(AthenaReferenceNamedRange))
                            {
                                // A named range counts as the driver when its first cell is the
                                // driver cell; the value recorded is also that first cell's value.
                                if ((reference as AthenaReferenceNamedRange).GetFirstCell().Equals(_driverSourceCell))
                                {
                                    _foundDriverSource = true;
                                    _sqsQueryReference = reference;
                                    _referenceIndex = _referenceCounter;
                                }

                                _referenceValues.Add(_referenceCounter, (reference as AthenaReferenceNamedRange).GetFirstCell().GetValue().ToString()+"|::|"+code);
                                (reference as AthenaReferenceNamedRange).SetIndexMode(_referenceCounter);
                                _referenceCounter++;
                            }
                            break;
                        
                        case DriverSourceTypes.Prompt:

                            // Only prompt references are recorded while a prompt is the driver;
                            // cell and named-range references are passed through without a number.
                            if (reference.GetType() == typeof(AthenaReferencePrompt))
                            {
                                // Matches when the prompt's name is the code of the driver prompt
                                // passed in, without regard to case, as prompts are looked up.
                                if ((reference as AthenaReferencePrompt).Name.ToLower() == _driverSourcePrompt.Code.ToLower())
                                {
                                    _foundDriverSource = true;
                                    _sqsQueryReference = reference;
                                    _referenceIndex = _referenceCounter;
                                }
                                    
                                (reference as AthenaReferencePrompt).SetIndexMode(_referenceCounter);
                                _referenceValues.Add(_referenceCounter, reference.ToValue().ToString()+"|::|"+code);
                                _referenceCounter++;
                            }
                            break;
                    }
                }
            }
            
            return reference;
        }

        /// <summary>
        /// Passed on unchanged to the sheet, like the other literal resolvers.
        /// </summary>
        public Object ResolveString(string value, ref Identities returnType, ref bool wasHandled)
        {
            return _cell.Sheet.ResolveString(value, ref returnType, ref wasHandled);
        }

        #endregion
    }
}
