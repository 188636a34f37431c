// Stand-in for the ICE engine's COM type library LsAgEx10p1: the records that LoadWorkbook fills.
// The engine is not rebuilt; this stand-in keeps a workbook's prompts, primary sheets and drill
// paths in the .ice file as the XML of LS_ALERT_EXEC_WORKBOOK.
namespace LsAgEx10p1
{
    public enum LS_ALERT_EXEC_TREE_CATEGORY
    {
        IS_BOOK = 0,
        IS_PRIMARY = 1,
        IS_DRILLDOWN = 10,
        IS_TRANSACTIONS = 20,
        IS_EXPAND = 30,
        IS_FILTER = 40,
        IS_BREAKOUT = 50,
        IS_BREAKOUT_HEADER = 100,
        IS_CUBE = 200
    }

    public struct LS_ALERT_EXEC_PROMPT
    {
        public string Code;
        public string Description;
        public string FilterFrom;
        public string FilterTo;
        public short IsMandatory;
    }

    public struct LS_ALERT_EXEC_PROMPT_STORE
    {
        public LS_ALERT_EXEC_PROMPT[] Prompts;
    }

    public struct LS_ALERT_EXEC_PRIMARY_SHEET
    {
        public string Title;
        public int SheetID;
        public LS_ALERT_EXEC_TREE_CATEGORY Category;
        public string EnabledList;
    }

    public struct LS_ALERT_EXEC_PRIMARY_SHEET_LIST
    {
        public LS_ALERT_EXEC_PRIMARY_SHEET[] Sheets;
    }

    public struct LS_ALERT_EXEC_MACRO_TREE_DATA
    {
        public string Text;
        public int Level;
        public int SheetID;
        public int ParentID;
        public LS_ALERT_EXEC_TREE_CATEGORY Category;
        public string EnabledList;
    }

    public struct LS_ALERT_EXEC_MACRO_TREE
    {
        public LS_ALERT_EXEC_MACRO_TREE_DATA[] Nodes;
    }

    public struct LS_ALERT_EXEC_MACRO
    {
        public string Code;
        public string Description;
        public string TimeTaken;
        public string ModifiedBy;
        public int MacroID;
        public LS_ALERT_EXEC_MACRO_TREE Tree;
    }

    public struct LS_ALERT_EXEC_MACRO_STORE
    {
        public LS_ALERT_EXEC_MACRO[] Macros;
    }

    public struct LS_ALERT_EXEC_WORKBOOK
    {
        public LS_ALERT_EXEC_PROMPT_STORE Prompts;
        public LS_ALERT_EXEC_PRIMARY_SHEET_LIST PrimarySheets;
        public LS_ALERT_EXEC_MACRO_STORE Macros;
    }
}
