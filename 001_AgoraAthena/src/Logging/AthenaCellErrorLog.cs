/*
 * Holds one log entry tied to a worksheet cell: its description, message, level and a Location
 * text computed once. It also lets a viewer jump to that cell through the sheet's worksheet
 * provider.
 */
namespace Agora.Athena.Logging
{
    public class AthenaCellErrorLog : AthenaLog
    {
        string _description;
        string _message;
        string _location;
        Agora.Athena.Datasources.AthenaCell _cell;
        LoggingLevels _level;

        /// <summary>
        /// cell must be non-null and have a Sheet, because Sheet.Name is read immediately. Location
        /// is sheet name, "!" and the cell's ToString(), captured once here.
        /// </summary>
        public AthenaCellErrorLog(string description, string message, Agora.Athena.Datasources.AthenaCell cell, LoggingLevels level)
        {
            _message = message;
            _description = description;
            _location = cell.Sheet.Name + "!" + cell.ToString();
            _level = level;
            _cell = cell;
        }

        public string Description
        {
            get
            {
                return _description;
            }
        }

        public string Message
        {
            get
            {
                return _message;
            }
        }

        public string Location
        {
            get
            {
                return _location;
            }
        }
        public LoggingLevels LogLevel
        {
            get
            {
                return _level;
            }
        }

        /// <summary>
        /// Always true, because every entry keeps a reference to its cell.
        /// </summary>
        public bool IsNavigatable
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// Asks the owning sheet's worksheet provider to raise its display request for the stored
        /// cell; the handlers of that request do the showing.
        /// </summary>
        public void NavigateTo()
        {
            _cell.Sheet.WorksheetProvider.FireAthenaCellRequestDisplay(_cell);
        }
    }
}
