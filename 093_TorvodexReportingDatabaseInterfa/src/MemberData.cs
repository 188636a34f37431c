namespace Torvodex.Reporting.DatabaseObjectModel
{
    /// <summary>The data of one member as a member browser shows it: names and level.</summary>
    public class MemberData : IMember
    {
        public MemberData(string uniqueName, string caption, string parentUniqueName, int levelNumber)
        {
            UniqueName = uniqueName;
            Caption = caption;
            ParentUniqueName = parentUniqueName;
            LevelNumber = levelNumber;
        }

        public string UniqueName { get; private set; }

        public string Caption { get; private set; }

        public string ParentUniqueName { get; private set; }

        public int LevelNumber { get; private set; }
    }
}
