namespace Torvodex.Reporting.OlapObjectModel.Resources
{
    /// <summary>The texts of the OLAP object model (the resource class its files name).</summary>
    internal static class Strings
    {
        public static string OlapSubSystem_Description
        {
            get { return "OLAP subsystem: database aliases, lists and string hierarchies of the project."; }
        }

        public static string TrueCaption
        {
            get { return "True"; }
        }

        public static string FalseCaption
        {
            get { return "False"; }
        }
    }
}
