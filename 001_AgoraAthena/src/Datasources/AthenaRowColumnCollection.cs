using System;
using System.IO;

namespace Agora.Athena.Datasources {
    /// <summary>
    /// This class is driven from Agora's Datasource methodology   It allows wrapping up all particular behaviors about a cell for updates
    /// to be made (i.e. can be associated with a cell, so edits can be readily done)
    /// </summary>
    public class AthenaRowColumnCollection {
        /// <summary>Default sizing
        /// </summary>
        public const int DefaultRowHeight = 17;
        public const int DefaultColumnWidth = 64;

        private AthenaRowColumn[] _items;
        private byte[] _data;
        private bool _isInited;

        /// <summary>
        /// Creates an empty RowColumn collection
        /// </summary>
        public AthenaRowColumnCollection(int size) {
            _items = new AthenaRowColumn[size];
            _isInited = true;
        }

        /// <summary>
        /// The bytes are decoded on first access; until then ToBytes hands them back unchanged.
        /// </summary>
        internal AthenaRowColumnCollection(byte[] data) {
            _data = data;
            _isInited = false;
        }

        public int Count {
            get {
                Init();
                return _items.Length;
            }
        }

        /// <summary>
        /// This is useful to see if you need to call up the indexer (since it may not exist, especially since we just
        /// return a default object if it doesn't exist)
        /// </summary>
        /// <param name="index">Index to look for</param>
        /// <returns>True if it is in the collection already</returns>
        public Boolean IsDefined(int index) {
            Init();
            // A negative index is not caught here, and the array access below will throw for it.
            if (index >= _items.Length) {
                return false;
            } else {
                return (_items[index] != null);
            }
        }

        /// <summary>
        /// The layout is an Int32 count followed by one entry per slot: a defined flag, and when it
        /// is true, an Int32 length and that many item bytes.
        /// </summary>
        private void Init() {
            if (_isInited) {
                return;
            }

            BinaryReader br = new BinaryReader(new MemoryStream(_data));

            //Read in the items
            _items = new AthenaRowColumn[br.ReadInt32()];
            for (int i = 0; i < _items.Length; i++) {
                bool isDefined = br.ReadBoolean();
                if (isDefined) {
                    int size = br.ReadInt32();
                    _items[i] = new AthenaRowColumn(br.ReadBytes(size));
                }
            }

            // Once the bytes are dropped, later ToBytes calls re-serialise from _items.
            _data = null;
            _isInited = true;
        }

        /// <summary>
        /// Writes the same layout Init reads. Slots that are null or still at defaultSize are
        /// written as undefined, so they read back as null and callers fall back to the default
        /// size.
        /// </summary>
        internal byte[] ToBytes(int defaultSize) {
            if (!_isInited && _data != null) {
                return _data;
            }

            //Push the data into a byte array
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);

            //Push the data in ... The secret is to ignore the data, if its a default width
            bw.Write(_items.Length);
            for (int i = 0; i < _items.Length; i++) {
                if (_items[i] == null) {
                    bw.Write(false);
                    continue;
                }

                // Storing only entries that differ from the default keeps sheets with mostly
                // default sizes small.
                if (_items[i].IsDefault(defaultSize)) {
                    bw.Write(false);
                    continue;
                }

                bw.Write(true);
                byte[] bytes = _items[i].ToBytes();
                bw.Write(bytes.Length);
                bw.Write(bytes);
            }

            return ms.ToArray();
        }

        /// <summary>Insert a new ROwColumn object at a certain index into the collection</summary>
        /// <param name="index">Index</param>
        internal void InsertAt(int index) {
            Init();
            AthenaRowColumn[] tmp = new AthenaRowColumn[_items.Length + 1];
            for (int i = 0; i < index; i++) {
                tmp[i] = _items[i];
            }

            tmp[index] = new AthenaRowColumn();
            for (int i = index; i < _items.Length; i++) {
                tmp[i + 1] = _items[i];
            }

            _items = tmp;
        }


        /// <summary>Remove a RowColumn object from the collection</summary>
        /// <param name="index">Index</param>
        public void RemoveAt(int index) {
            Init();
            AthenaRowColumn[] tmp = new AthenaRowColumn[_items.Length - 1];
            for (int i = 0; i < index; i++) {
                tmp[i] = _items[i];
            }

            for (int i = index + 1; i < _items.Length; i++) {
                tmp[i - 1] = _items[i];
            }

            _items = tmp;
        }

        /// <summary>Resize the collection</summary>
        public void Resize(int size) {
            Init();
            if (size == _items.Length) {
                return;
            }

            int min = Math.Min(size, _items.Length);
            AthenaRowColumn[] tmp = new AthenaRowColumn[size];
            for (int i = 0; i < min; i++) {
                tmp[i] = _items[i];
            }

            _items = tmp;
        }

        /// <summary>
        /// Can return null for an undefined slot; use IsDefined first when a null entry matters.
        /// </summary>
        public AthenaRowColumn this[int index] {
            get {
                Init();
                return _items[index];
            }

            set {
                Init();
                _items[index] = value;
            }
        }
    }
}
