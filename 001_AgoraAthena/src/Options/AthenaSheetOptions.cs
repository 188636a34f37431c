/*
 * Holds per-sheet display and page settings and stores them as a small binary block. An instance
 * built from saved bytes defers decoding: Init runs on the first property get or set. If no
 * property was touched, ToBytes hands back the original bytes unchanged. The block is an Int32 of
 * flag bits followed by one byte each for page size and orientation, so Init and ToBytes must
 * agree on that layout.
 */
using Agora.Athena.Render;
using Agora.Athena.Datasources;

using System.IO;

namespace Agora.Athena.Options
{
    public class AthenaSheetOptions
    {
        /// <summary>
        /// Names the display flag bits that Init and ToBytes test and set with literal masks; Init
        /// reads the lower bits 0x01, 0x02 and 0x04 as visibility.
        /// </summary>
        enum SheetSaveOptions
        {
            ShowGridlines = 0x08,
            ShowRowHeaders = 0x10,
            ShowColumnHeaders = 0x20,
            ShowRowColumnHeadersInLiveMode = 0x40
        }

        AthenaWorksheet _sheet;
        AthenaVisibiltyModes _visibiltyMode = AthenaVisibiltyModes.Visible;
        /// <summary>
        /// New sheets keep these defaults. For loaded sheets Init overwrites them all, except
        /// visibility when none of its bits is set.
        /// </summary>
        bool _ShowGridlines = true;
        bool _ShowRowHeaders = true;
        bool _ShowColumnHeaders = true;
        bool _ShowRowColumnHeadersInLiveMode = false;
        AthenaPageTypes _PageSize = AthenaPageTypes.A4;
        AthenaPageOrientation _PageOrientation = AthenaPageOrientation.Landscape;
        /// <summary>
        /// The raw saved block, kept until Init decodes it; ToBytes returns it as is while
        /// _isInited is false.
        /// </summary>
        byte[] _data;
        bool _isInited;

        /// <summary>
        /// New sheet: there is nothing to decode, so the defaults stand and ToBytes builds fresh
        /// bytes.
        /// </summary>
        internal AthenaSheetOptions(AthenaWorksheet sheet)
        {
            _sheet = sheet;
            _isInited = true;
        }

        /// <summary>
        /// Loaded sheet: decoding waits until a property is first used.
        /// </summary>
        internal AthenaSheetOptions(AthenaWorksheet sheet, byte[] data)
        {
            _sheet = sheet;
            _isInited = false;
            _data = data;
        }

        void Init()
        {
            if (_isInited == true)
            {
                return;
            }
            // Set before decoding starts, so Init runs at most once per instance.
            _isInited = true;

            //Decode binary
            BinaryReader br = new BinaryReader(new MemoryStream(_data));
            int data = br.ReadInt32();

            // Visibilty Modes
            if ((data & 0x01) > 0)
            {
                _visibiltyMode = AthenaVisibiltyModes.Visible;
            }
            else if ((data & 0x02) > 0)
            {
                _visibiltyMode = AthenaVisibiltyModes.Hidden;
            }
            else if ((data & 0x04) > 0)
            {
                _visibiltyMode = AthenaVisibiltyModes.VeryHidden;
            }

            // Example: flags 0x39 give Visible plus gridlines, row headers and column headers,
            // with live-mode headers off.
            _ShowGridlines = ((data & 0x08) > 0);
            _ShowColumnHeaders = ((data & 0x20) > 0);
            _ShowRowHeaders = ((data & 0x10) > 0);
            _ShowRowColumnHeadersInLiveMode = ((data & 0x40) > 0);

            // Each value is cast from a single byte, so these enum values must fit in 0..255 to
            // round-trip.
            _PageSize = (AthenaPageTypes)br.ReadByte();
            _PageOrientation = (AthenaPageOrientation)br.ReadByte();

        }

        internal byte[] ToBytes()
        {
            // Loaded options that were never touched go back byte for byte, with no decode and
            // re-encode.
            if (_isInited == false)
            {
                return _data;
            }

            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);

            // Starts from the visibility enum's integer value and ORs in the display flags.
            int data = (int)_visibiltyMode;

            if(_ShowGridlines == true)
            {
                data |= 0x08;
            }
            if (_ShowColumnHeaders == true)
            {
                data |= 0x20;
            }
            if (_ShowRowColumnHeadersInLiveMode == true)
            {
                data |= 0x40;
            }
            if (_ShowRowHeaders == true)
            {
                data |= 0x10;
            }

            // Same layout that Init reads: Int32 flags, then the page size and orientation bytes.
            bw.Write(data);
            bw.Write((byte)_PageSize);
            bw.Write((byte)_PageOrientation);

            return ms.ToArray();
        }



        public AthenaVisibiltyModes VisiblityMode
        {
            get
            {
                // Every accessor calls Init first, so a value that was set can never be
                // overwritten later by the lazy decode.
                Init();
                return _visibiltyMode;
            }
            set
            {
                Init();
                _visibiltyMode = value;
            }
        }

        public bool ShowGridlines
        {
            get
            {
                Init();
                return _ShowGridlines;
            }
            set
            {
                Init();
                _ShowGridlines = value;
            }
        }

        public bool ShowRowHeaders
        {
            get
            {
                Init();
                return _ShowRowHeaders;
            }
            set
            {
                Init();
                _ShowRowHeaders = value;
            }
        }

        public bool ShowRowColumnHeadersInLiveMode
        {
            get
            {
                Init();
                return _ShowRowColumnHeadersInLiveMode;
            }
            set
            {
                Init();
                _ShowRowColumnHeadersInLiveMode = value;
            }
        }

        public bool ShowColumnHeaders
        {
            get
            {
                Init();
                return _ShowColumnHeaders;
            }
            set
            {
                Init();
                _ShowColumnHeaders = value;
            }
        }

        public AthenaPageTypes PageSize
        {
            get
            {
                Init();
                return _PageSize;
            }
            set
            {
                Init();
                _PageSize = value;
            }

        }

        public AthenaPageOrientation PageOrientation
        {
            get
            {
                Init();
                return _PageOrientation;
            }
            set
            {
                Init();
                _PageOrientation = value;
            }


        }

    }
}
