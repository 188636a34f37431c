/*
 * Loads an ICE workbook through a COM object and turns its prompts, primary sheets and macro trees
 * into a RecalculationOption. TryLoadWorkBook runs LoadWorkBook under a shared lock that it does
 * not wait for, so only one load runs at a time through that path. LoadWorkBook checks the user,
 * loads the workbook into a COM struct and checks the error text the load reports. It then calls
 * the three Build methods, each reading one part of the struct and adding model objects to the
 * option. The COM object is stopped in finally on success and on failure.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Runtime.InteropServices;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Converter;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive
{
    public class ICEFileParser
    {
        #region TryLoadWorkBook
        /// <summary>
        /// Returns true only when the lock was taken and the load finished; option is assigned only
        /// then. Exceptions from LoadWorkBook propagate once the lock is released, and on false the
        /// option is left as it was.
        /// </summary>
        public static bool TryLoadWorkBook(string iceFileName, string user, string password, ref RecalculationOption option)
        {
            // TryEnter with no timeout returns at once, so a caller arriving while another load
            // holds the lock gets false instead of blocking.
            if (Monitor.TryEnter(ExecutiveLockObject.Instance))
            {
                s_log.Debug("The user {0} got lock", user);
                try
                {
                    option = LoadWorkBook(iceFileName, user, password);
                }
                finally
                {
                    // Releasing in finally matters because a thrown load would otherwise keep the
                    // lock, and every later TryLoadWorkBook call would return false.
                    Monitor.Exit(ExecutiveLockObject.Instance);
                    s_log.Debug("Exit the lock");
                }
                return true;
            }
            return false;
        }
        #endregion

        #region LoadWorkBook
        /// <summary>
        /// User and file name must be non-empty, while the password may be empty but not null.
        /// SSException types pass through unchanged and any other exception is wrapped in
        /// ICEParseException.
        /// </summary>
        public static RecalculationOption LoadWorkBook(string iceFileName, string user, string password)
        {
            ArgumentHelper.CheckNotNullOrEmpty("iceFileName", iceFileName);
            ArgumentHelper.CheckNotNullOrEmpty("user", user);
            ArgumentHelper.CheckNotNull("password", password);
            RecalculationOption option = null;
            LsAgEx10p1.LsExecInterface visionCom = null;
            try
            {
                s_log.Debug("Creating the COM object...");
                visionCom = (LsAgEx10p1.LsExecInterface)Activator.CreateInstance(util.ComClass.GetTypeFromCLSID(new Guid("BC22D6A5-D62F-4DD2-9888-FDCDBA0EC0C6")));
                LsAgEx10p1.LS_ALERT_EXEC_WORKBOOK iceData = new LsAgEx10p1.LS_ALERT_EXEC_WORKBOOK();

                s_log.Debug("Validate the user and password...");
                // The COM methods take ref parameters, so locals are passed to keep the caller's
                // arguments out of reach of whatever the call writes back.
                string validateUser = user;
                string validatePassword = password;
                bool result = visionCom.ValidateUser(ref validateUser, ref validatePassword);
                if (!result)
                {
                    s_log.Error("The user {0} could not be validated. {1}", user, visionCom.ErrorDescription);
                    throw new InvalidUserOrPasswordException();
                }
                
                s_log.Debug("Starting load the workbook...");
                string fileName = iceFileName;
                string loadUser = user;
                // The load receives an empty password; the real password is used only by
                // ValidateUser above.
                string loadPassword = string.Empty;

                bool isValue = true;

                visionCom.LoadWorkbook(ref iceData, ref fileName, ref loadUser, ref loadPassword, ref isValue);
				
				// The load reports failure through ErrorDescription rather than by throwing, and a
				// null or empty value counts as success. Two codes become
				// InvalidUserOrPasswordException, and any other text becomes ICEParseException
				// with that text as extra info.
				var errorDescription = visionCom.ErrorDescription;

                if (!string.IsNullOrEmpty(errorDescription))
                {
                    s_log.Error("The error occured. {0}", errorDescription);
                    if (errorDescription.Equals("IS_USER_NOT_FOUND") || errorDescription.Equals("IS_PASSWORD_INVALID"))
                    {
                        throw new InvalidUserOrPasswordException();
                    }
                    else
                    {
                        throw new ICEParseException(errorDescription, null);
                    }
                }

                // The option is created only after the load succeeded, so a failed load never
                // yields a partly filled option.
                option = new RecalculationOption();

                s_log.Debug("Building the prompts...");
                BuildPrompts(iceData.Prompts, option);
                s_log.Debug("Building the primary sheets...");
                BuildPrimarySheets(iceData.PrimarySheets, option);
                s_log.Debug("Building the drill paths...");
                BuildDrillPaths(iceData, option);
            }
            catch (SSException e)
            {
                // Catching SSException first stops the general handler below from wrapping an
                // ICEParseException thrown above inside another one.
                throw e;
            }
            catch (Exception e)
            {
                // Anything else, such as a COM failure, is logged and wrapped so callers see a
                // single parse exception type.
                s_log.Error(e);
                throw new ICEParseException(e);
            }
            finally
            {
                // visionCom stays null when creating the COM instance failed, and then there is
                // nothing to stop.
                if (visionCom != null)
                {
                    try
                    {
                        s_log.Debug("Stoping the running COM object...");
                        visionCom.StopRunning();
                        s_log.Debug("The COM object is stopped.");
                    }
                    catch (Exception e)
                    {
                        // A failure while stopping is only logged at verbose level, so it cannot
                        // replace the exception already in flight or discard a good result.
                        s_log.Verbose(e);
                    }
                }
            }
            return option;
        }

        /// <summary>
        /// Entries with a null or empty Code are skipped because the Prompt.Code setter rejects
        /// such values. A nonzero IsMandatory becomes true, so 0 gives false and 1 or -1 gives
        /// true.
        /// </summary>
        private static void BuildPrompts(LsAgEx10p1.LS_ALERT_EXEC_PROMPT_STORE prompts, RecalculationOption option)
        {
            if (prompts.Prompts != null)
            {
                Prompt prompt;
                for (int i = 0; i < prompts.Prompts.Length; i++)
                {
                    if (!string.IsNullOrEmpty(prompts.Prompts[i].Code))
                    {
                        prompt = new Prompt
                        {
                            Code = prompts.Prompts[i].Code,
                            Description = prompts.Prompts[i].Description,
                            FilterFrom = prompts.Prompts[i].FilterFrom,
                            FilterTo = prompts.Prompts[i].FilterTo,
                            IsMandatory = prompts.Prompts[i].IsMandatory != 0
                        };
                        option.AddPrompt(prompt);
                        s_log.Verbose("Prompt : Code = {0}, Description = {1}, FilterFrom = {2}, FilterTo = {3}, IsManatory = {4}", prompt.Code, prompt.Description, prompt.FilterFrom, prompt.FilterTo, prompt.IsMandatory);
                    }
                }
            }
        }

        /// <summary>
        /// Sheets with an empty Title are skipped because the PrimarySheet.Title setter would throw
        /// on them. Each kept sheet gets its own profile built from its enabled list.
        /// </summary>
        private static void BuildPrimarySheets(LsAgEx10p1.LS_ALERT_EXEC_PRIMARY_SHEET_LIST sheetData, RecalculationOption option)
        {
            LsAgEx10p1.LS_ALERT_EXEC_PRIMARY_SHEET[] sheets = sheetData.Sheets;
            if (sheets != null)
            {
                foreach (LsAgEx10p1.LS_ALERT_EXEC_PRIMARY_SHEET sheet in sheets)
                {
                    if (!string.IsNullOrEmpty(sheet.Title))
                    {
                        PrimarySheet theSheet = new PrimarySheet
                        {
                            Title = sheet.Title,
                            SheetID = sheet.SheetID.ToString(),
                            Category = CategoryConverter.ConvertToCategory(sheet.Category),
                            Profile = GetProfileSetting(sheet.EnabledList)
                        };
                        // This must follow the initializer, because Profile and Category are set
                        // only there; the flag depends on the converted category.
                        theSheet.Profile.IsSelectedEnabled = IsSelectedEnabled(theSheet.Category);
                        option.AddPrimarySheet(theSheet);
                        s_log.Verbose("PrimarySheet : Title = {0}, SheetID = {1}, Category = {2}", theSheet.Title, theSheet.SheetID, theSheet.Category);
                    }
                }
            }
        }

        /// <summary>
        /// Macros with an empty Code are skipped, since the DrillPath.Code setter rejects them.
        /// Each macro's tree is attached before the path is added to the option.
        /// </summary>
        private static void BuildDrillPaths(LsAgEx10p1.LS_ALERT_EXEC_WORKBOOK iceData, RecalculationOption option)
        {
            LsAgEx10p1.LS_ALERT_EXEC_MACRO[] macros = iceData.Macros.Macros;
            if (macros != null)
            {
                foreach (LsAgEx10p1.LS_ALERT_EXEC_MACRO macro in macros)
                {
                    if (!string.IsNullOrEmpty(macro.Code))
                    {
                        DrillPath drillPath = new DrillPath
                        {
                            Code = macro.Code,
                            Description = macro.Description,
                            TimeTaken = macro.TimeTaken,
                            ModifiedBy = macro.ModifiedBy,
                            MacroID = macro.MacroID.ToString(),
                        };
                        BuildDrillPathTree(macro.Tree, drillPath);
                        option.AddDrillPath(drillPath);
                        s_log.Verbose("DrillPath : Code = {0}, Description = {1}, TimeTaken = {2}, ModifiedBy = {3}, MarcoID = {4}", drillPath.Code, drillPath.Description, drillPath.TimeTaken, drillPath.ModifiedBy, drillPath.MacroID);
                    }
                }
            }
        }

        /// <summary>
        /// Builds the tree one level per pass. The list starts with a single null parent, which
        /// stands for the root pass. Each pass hands every current parent to the overload below and
        /// collects the nodes it creates, and those become the parents for the next level. Example:
        /// A is level 0, B is level 1 with A as parent, C is level 2 with B as parent. Pass 0 makes
        /// A the root, pass 1 attaches B to A, pass 2 attaches C to B, and pass 3 finds nothing, so
        /// the loop ends.
        /// </summary>
        private static void BuildDrillPathTree(LsAgEx10p1.LS_ALERT_EXEC_MACRO_TREE tree, DrillPath drillPath)
        {
            List<DrillPathNode> parentNodeList = new List<DrillPathNode>();
            parentNodeList.Add(null);
            // Save the child nodes to this list
            List<DrillPathNode> subNodeList = new List<DrillPathNode>();
            int level = 0;
            // Starting from the single null entry makes the count 1, so the root pass always runs.
            int count = parentNodeList.Count;
            while (count > 0)
            {
                foreach (DrillPathNode parent in parentNodeList)
                {
                    BuildDrillPathTree(tree, subNodeList, level, parent, drillPath);
                }
                level += 1;
                count = subNodeList.Count;
                parentNodeList.Clear();
                parentNodeList.AddRange(subNodeList);
                subNodeList.Clear();
            }
        }

        /// <summary>
        /// Creates a node for every entry with non-empty Text at the given level. It links the node
        /// to parent only when the parent's SheetID equals the entry's ParentID as a string. The
        /// node goes into nodes either way, so it is offered as a parent on the next pass.
        /// </summary>
        private static void BuildDrillPathTree(LsAgEx10p1.LS_ALERT_EXEC_MACRO_TREE tree, List<DrillPathNode> nodes,
            int level, DrillPathNode parent, DrillPath drillPath)
        {
            if (tree.Nodes != null)
            {
                for (int i = 0; i < tree.Nodes.Length; i++)
                {
                    LsAgEx10p1.LS_ALERT_EXEC_MACRO_TREE_DATA data = tree.Nodes[i];
                    if (!string.IsNullOrEmpty(data.Text) && data.Level == level)
                    {
                        DrillPathNode node = new DrillPathNode
                        {
                            Text = data.Text,
                            SheetID = data.SheetID.ToString(),
                            Profile = GetProfileSetting(data.EnabledList),
                            Category = CategoryConverter.ConvertToCategory(data.Category)
                        };
                        node.Profile.IsSelectedEnabled = IsSelectedEnabled(node.Category);
                        s_log.Verbose("DrillPathNode : Text = {0}, SheetID = {1}, Category = {2}", node.Text, node.SheetID, node.Category);
                        // A null parent marks the level-0 pass, where the node is stored as the
                        // drill path's root rather than linked as a child.
                        if (parent != null)
                        {
                            if (parent.SheetID == data.ParentID.ToString())
                            {
                                parent.AddChildNode(node);
                            }
                        }
                        else
                        {
                            // The first level
                            drillPath.TreeNode = node;
                        }
                        nodes.Add(node);
                    }
                }
            }
        }

        /// <summary>
        /// Removes empty items from the comma list before conversion. A comma is written before
        /// each kept item except the first, so "a,,b,c," becomes "a,b,c".
        /// </summary>
        private static DrillProfile GetProfileSetting(string enabledListValue)
        {
            // With null or empty input the loop is skipped and the converter receives an empty
            // string. A new profile is made on every call, so no two sheets or nodes share one.
            StringBuilder sb = new StringBuilder();
            DrillProfile profile = new DrillProfile();
            if (!string.IsNullOrEmpty(enabledListValue))
            {
                string[] values = enabledListValue.Split(',');
                for (int i = 0; i < values.Length; i++)
                {
                    if (!string.IsNullOrEmpty(values[i]))
                    {
                        if (sb.Length > 0)
                        {
                            sb.Append(",");
                        }
                        sb.Append(values[i]);
                    }
                }
            }
            profile.EnabledOutputContents = OutputContentConverter.ConvertToOutputContent(sb.ToString());
            return profile;
        }

        /// <summary>
        /// Returns true for exactly the seven categories listed and false for any other value,
        /// including categories added later.
        /// </summary>
        private static bool IsSelectedEnabled(Category category)
        {
            bool r = false;
            switch (category)
            {
                case Category.IS_PRIMARY:
                case Category.IS_CUBE:
                case Category.IS_DRILLDOWN:
                case Category.IS_EXPAND:
                case Category.IS_FILTER:
                case Category.IS_TRANSACTIONS:
                case Category.IS_BREAKOUT:
                    r = true;
                    break;
                default:
                    r = false;
                    break;
            }
            return r;
        }
        #endregion
        /// <summary>
        /// One static logger serves every call, including concurrent calls that bypass the lock by
        /// using LoadWorkBook directly.
        /// </summary>
        private static ISSLog s_log = new SSLog(typeof(ICEFileParser));
    }
}
