using System;
using System.Linq;
using System.Drawing;
using System.IO;
using Agora.Athena.Formatting;
using Agora.Athena.Perf;

namespace Agora.Athena.Datasources {
    /// <summary>
    /// This class is the primary means of inserting pictures into an Excel Spreadsheet.
    /// It can also be used as a way to push pictures 
    /// </summary>
    public class AthenaImage {
        /// <summary>An image represents an image in Athena 
        /// Images can have borders, backgrounds, transparency and/or titles associated with them. 
        /// Titles are <b>NOT VISIBLE</b>, and are intended to be used as <b><i>tooltips</i></b> or documentation.</summary>
        private enum AthenaImageFlags {
            /// <summary>No Additional Information (a plain picture)</summary>
            Default = 0,
            /// <summary>Image Has A Title</summary>
            HasTitle = 1,
            /// <summary>Image Has A Border</summary>
            HasBorder = 2,
            /// <summary>Image Has A Background</summary>
            HasBackground = 4,
            /// <summary>Image Has Transparency</summary>
            HasTransparency = 8,
        };

        /// <summary>
        /// An image created from bytes keeps them in _data and decodes them lazily on first access
        /// to any Init-guarded member; X, Y, Width and Height are never deferred.
        /// </summary>
        private Image _image;
        private AthenaObjectPositions _positionType;

        private Color _backgroundColor = Color.Transparent;
        private AthenaBorder _border;
        private float _x, _y;
        private int _width, _height;
        /// <summary>
        /// 100 means fully opaque; any other value is written out with the HasTransparency flag.
        /// </summary>
        private int _transparency = 100;
        private string _title = "";
        /// <summary>
        /// SetBorder sets this, and so does Init when it reads a border, so HasBorder reports
        /// true.
        /// </summary>
        private bool _hasBorder;
        private byte[] _data;
        private bool _isInited;

        /// <summary>
        /// Used for deserialisation; leaving _isInited false makes ToBytes return these bytes
        /// untouched until something forces a decode.
        /// </summary>
        internal AthenaImage(byte[] data, float x, float y, int width, int height) {
            _isInited = false;
            // Init returns early here because _data has not been assigned yet, so this only copies
            // the default value of _positionType into itself.
            _positionType = this.PositionType;
            _x = x;
            _y = y;
            _width = width;
            _height = height;
            _data = data;
        }

        /// <summary>Create and instantialized an AthenaImage object</summary>
        /// <param name="image">An image object such as the one returned from csImageLib</param>
        /// <param name="x">X (in X12 Columns)</param>
        /// <param name="y">Y (in Y12 columns)</param>
        /// <param name="width">Width (in X12 columns)</param>
        /// <param name="height">Height (in Y12 Columns)</param>
        public AthenaImage(Image image, float x, float y, int width, int height) {
            _image = image;
            _positionType = this.PositionType;
            _x = x;
            _y = y;
            _width = width;
            _height = height;
            _isInited = true;
        }

        /// <summary>Create and instantialized an AthenaImage object</summary>
        /// <param name="image">An image object such as the one returned from csImageLib</param>
        /// <param name="x">X (in X12 Columns)</param>
        /// <param name="y">Y (in Y12 columns)</param>
        public AthenaImage(Image image, float x, float y)
            : this(image, x, y, image.Width, image.Height) {
        }

        /// <summary>
        /// The layout is a flags byte, then the optional background, border, title and transparency
        /// in that order, then an Int32 length followed by the image bytes. The read order must
        /// match the write order in ToBytes.
        /// </summary>
        private void Init() {
            if (_isInited || _data == null) {
                return;
            }

            // Set before reading so the property getters used during decoding do not call back
            // into Init.
            _isInited = true;
            BinaryReader br = new BinaryReader(new MemoryStream(_data));
            AthenaImageFlags flags = (AthenaImageFlags)br.ReadByte();
            if ((flags & AthenaImageFlags.HasBackground) > 0) {
                _backgroundColor = Color.FromArgb(br.ReadInt32());
            }

            if ((flags & AthenaImageFlags.HasBorder) > 0) {
                _border = new AthenaBorder(br);
                _hasBorder = true;
            }

            if ((flags & AthenaImageFlags.HasTitle) > 0) {
                _title = br.ReadString();
            }

            if ((flags & AthenaImageFlags.HasTransparency) > 0) {
                _transparency = br.ReadByte();
            }

            int size = br.ReadInt32();
            MemoryStream ms = new MemoryStream(br.ReadBytes(size));
            _image = Image.FromStream(ms);
            // Clearing the bytes means that from here on ToBytes re-encodes from the image instead
            // of returning the raw data.
            _data = null;
        }

        internal byte[] ToBytes() {
            if (!_isInited) {
                return _data;
            }

            //Push the data into a byte array
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            AthenaImageFlags flags = AthenaImageFlags.Default;
            // An empty title sets no flag, so it is never written and reads back as "" from the
            // field default.
            if (_title.Length > 0) {
                flags |= AthenaImageFlags.HasTitle;
            }
            if (_backgroundColor != Color.Transparent) {
                flags |= AthenaImageFlags.HasBackground;
            }
            if (_hasBorder) {
                flags |= AthenaImageFlags.HasBorder;
            }
            if (_transparency != 100) {
                flags |= AthenaImageFlags.HasTransparency;
            }
            // The writes must follow Init's read order (background, border, title, transparency)
            // even though the flags are set in a different order.
            bw.Write((byte)flags);

            if (_backgroundColor != Color.Transparent) {
                bw.Write(_backgroundColor.ToArgb());
            }

            if (_hasBorder) {
                _border.ToBinaryWriter(bw);
            }

            if (_title.Length > 0) {
                bw.Write(_title);
            }

            if (_transparency != 100) {
                bw.Write((byte)_transparency);
            }

            // Always re-encoded as BMP, whatever the source format was. If saving throws, the
            // length and image bytes are left out and Init will misread the result.
            try {
                MemoryStream tmp = new MemoryStream();
                _image.Save(tmp, System.Drawing.Imaging.ImageFormat.Bmp);

                //Write an image	
                byte[] d = tmp.ToArray();
                bw.Write(d.Length);
                bw.Write(d);
            } catch (Exception ex) {
                System.Console.WriteLine(ex.Message);
            }

            return ms.ToArray();
        }

        /// <summary>The Border for an image</summary>
        public AthenaBorder Border {
            get {
                Init();
                return _border;
            }
        }

        /// <summary>Add a border for an image</summary>
        /// <param name="border">The border</param>
        public void SetBorder(AthenaBorder border) {
            Init();
            _hasBorder = true;
            _border = border;
        }

        /// <summary>Remove the image border</summary>
        public void RemoveBorder() {
            Init();
            // Clears only the flag; the border object stays in place and is still returned by
            // Border.
            _hasBorder = false;
        }

        /// <summary>Has border</summary>
        public bool HasBorder {
            get {
                Init();
                return _hasBorder;
            }
        }

        /// <summary>Get or set the background color</summary>
        public Color BackgroundColor {
            get {
                Init();
                return _backgroundColor;
            }

            set {
                Init();
                _backgroundColor = value;
            }
        }

        /// <summary>Get or set the Title (like a tooltip)</summary>
        public string Title {
            get {
                Init();
                return _title;
            }

            set {
                Init();
                _title = value;
            }
        }
        /// <summary>Get or set the Transparency (100 = Totally Opaque, 0 Are Transparent)</summary>
        public int Transparency {
            get {
                Init();
                return _transparency;
            }

            set {
                Init();
                _transparency = value;
            }
        }

        /// <summary>The image</summary>
        public Image Image {
            get {
                Init();
                return _image;
            }
        }

        /// <summary>A flag telling if this is a tooltip or an embedded text</summary>
        public AthenaObjectPositions PositionType {
            get {
                Init();
                return _positionType;
            }
        }

        /// <summary>
        /// The left corner
        /// </summary>
        public float X { get { return _x; } }

        /// <summary>
        /// The top corner
        /// </summary>
        public float Y { get { return _y; } }

        /// <summary>
        /// The width of the image
        /// </summary>
        public int Width { get { return _width; } }

        /// <summary>
        /// The height of the image
        /// </summary>
        public int Height { get { return _height; } }
    }

}
