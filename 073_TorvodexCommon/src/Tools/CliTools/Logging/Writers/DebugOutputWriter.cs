/*
 * A log writer identified by "DebugOutput"; its Write method accepts text and has an empty body.
 */
namespace Torvodex.Common.Tools.CliTools.Logging.Writers
{
    class DebugOutputWriter : ILogWriter
    {
        public const string ID = "DebugOutput";

        public string Id
        { 
            get { return ID; }
        }

        public void Write(string text)
        {
        }
    }
}
