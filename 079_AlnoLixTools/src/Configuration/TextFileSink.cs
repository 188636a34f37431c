/*
 * Holds the settings of a rotating text log: file name, absolute folder, number of files to keep
 * and size limit per file in megabytes. Each setter throws when its validator or range check
 * fails, and all three constructors assign through the setters. Save writes the settings as an XML
 * element with the size in bytes, and Load reads them back into megabytes; TextPoolSink takes its
 * paths and rotation limits from these properties.
 */
using Torvodex.Common.Tools;
using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tools.Configuration
{
    /// <summary>
    /// Defines the configuration data of a textfile sink. 
    /// A textfile sink is a technology for storing logging messages in a local textfile (pool).
    /// </summary>
    public class TextFileSink
    {
        #region Constants

        /// <summary>
        /// Range checked by the MaximumFileCount setter; the minimum also serves as the default
        /// count.
        /// </summary>
        public const int FileCountMinimum = 2;
        public const int FileCountMaximum = 100;
        /// <summary>
        /// Megabyte range for MaximumFileSize; the 1 MB minimum is also the default.
        /// </summary>
        public const int FileSizeMinimum = 1;
        public const int FileSizeMaximum = 100;

        #endregion

        #region Constructors

        /// <summary>
        /// Defaults are name Log, the machine data folder, 2 files and 1 MB, each going through its
        /// validating setter.
        /// </summary>
        public TextFileSink()
        {
            FileName = "Log";
            FileFolder = Torvodex.Common.Tools.ConfigFileManager.MachineDataPath;
            MaximumFileCount = FileCountMinimum;
            MaximumFileSize = FileSizeMinimum;
        }
        public TextFileSink(string fileName) : this() 
        {
            FileName = fileName;
        }
        /// <summary>
        /// Does not chain to the defaults; arguments are validated in this order, so a bad name
        /// throws before the folder is checked.
        /// </summary>
        public TextFileSink(string fileName, string fileFolder, int maximumFileCount, int maximumFileSize)
        {
            FileName = fileName;
            FileFolder = fileFolder;
            MaximumFileCount = maximumFileCount;
            MaximumFileSize = maximumFileSize;
        }

        #endregion

        #region Properties

        public string FileName
        {
            get { return _fileName; }
            set
            {
                if (!Validators.IsValidFileName(value))
                {
                    throw new InvalidFileOrPathNameException();
                }
                _fileName = value;
            }
        }

        public string FileFolder
        {
            get { return _fileFolder; }
            set
            {
                if (!Validators.IsValidAbsolutePath(value))
                {
                    throw new InvalidFileOrPathNameException();
                }
                _fileFolder = value;
            }
        }

        public int MaximumFileCount
        {
            get { return _maximumFileCount; }
            set
            {
                if (value < FileCountMinimum || value > FileCountMaximum)
                {
                    throw new InvalidMaximumFileCountException(FileCountMinimum,FileCountMaximum);
                }
                _maximumFileCount = value;
            }
        }

        public int MaximumFileSize // in MB
        {
            get { return _maximumFileSize; }
            set
            {
                if (value < FileSizeMinimum || value > FileSizeMaximum)
                {
                    throw new InvalidMaximumFileSizeException(FileSizeMinimum, FileSizeMaximum);
                }
                _maximumFileSize = value;
            }
        }

        #endregion

        #region Internals

        /// <summary>
        /// Builds the copy through the setters, so every copied value is validated again.
        /// </summary>
        internal TextFileSink DeepCopy()
        {
            TextFileSink refTextFileSink = new TextFileSink();
            refTextFileSink.FileName = _fileName;
            refTextFileSink.FileFolder = _fileFolder;
            refTextFileSink.MaximumFileCount = _maximumFileCount;
            refTextFileSink.MaximumFileSize = _maximumFileSize;
            return refTextFileSink;
        }

        internal void Save(XmlBuilder builder)
        {
            builder.BeginElement("TextFileSink");
            builder.AddElement<string>("FileName", _fileName);
            builder.AddElement<string>("FileFolder", _fileFolder);
            builder.AddElement<int>("MaximumFileCount", _maximumFileCount);
            // Stored in bytes: 5 MB becomes 5 * 1024 * 1024 = 5242880, and the 100 MB maximum
            // gives 104857600, which fits in an int.
            builder.AddElement<int>("MaximumFileSize", _maximumFileSize * 1024 * 1024);
            builder.EndElement();
        }

        internal bool Load(XmlLoader loader)
        {
            // Without the element nothing is read and the current values stay.
            if (!loader.SelectElement("TextFileSink")) return false;
            // Reads straight into the backing fields, so the setters' checks are not applied to
            // loaded values.
            loader.ReadElement<string>("FileName", out _fileName);
            loader.ReadElement<string>("FileFolder", out _fileFolder);
            loader.ReadElement<int>("MaximumFileCount", out _maximumFileCount);
            loader.ReadElement<int>("MaximumFileSize", out _maximumFileSize);
            // Integer division turns bytes back into megabytes, e.g. 5242880 / 1048576 = 5; a
            // remainder below a whole megabyte is rounded down.
            _maximumFileSize /= (1024 * 1024);
            loader.UnselectElement();
            return true;
        }

        #endregion

        #region Member variables

        private string _fileName;
        private string _fileFolder;
        private int _maximumFileCount;
        private int _maximumFileSize;

        #endregion
    }
}
