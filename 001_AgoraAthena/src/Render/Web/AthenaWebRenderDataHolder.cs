namespace Agora.Athena.Render.Web {
	using System;
    using System.Text;
    using Agora.Athena.Datasources;

    /// <summary>
    /// Holds persistent HTML content
    /// </summary>
    public class AthenaWebRenderDataHolder : AthenaBinaryStorageObject {

        private string _data = "";
        /// <summary>
        /// This is the storage key. It is public, so callers can change it after construction.
        /// </summary>
        public string _KeyValue = "CellHTML";

        // Default constructor
        public AthenaWebRenderDataHolder() {}

        /// <summary>
        /// Constructor with a value
        /// </summary>
        /// <remarks>
        /// By default will use "CellHTML"
        /// </remarks>
        /// <param name="data">a string</param>
        public AthenaWebRenderDataHolder(
            string data    
        )
        {
            _data = data;
        }

        /// <summary>
        /// Constructor with a value and a object key name
        /// </summary>
        /// <remarks>
        /// By default will use "CellHTML"
        /// but this can be overriden by _KeyValue member variable
        /// if using "CellXML" for instance. Use "HybridXML" for combined
        /// HTML and XML format.
        /// </remarks>
        /// <param name="data">a string</param>
        /// <param name="newKey">a key name</param>
        public AthenaWebRenderDataHolder(
            string data,
            string newKey
        )
        {
            _data = data;
            _KeyValue = newKey;
        }

        /// <summary>
        /// Convert a string into a byte array
        /// </summary>
        /// <returns>a byte array</returns>
        public byte[] ToBytes() {  
			// Uses UTF-16 (Encoding.Unicode), so FromBytes must decode with the same encoding or
			// the text comes back garbled. An empty value gives an empty array.
			return System.Text.Encoding.Unicode.GetBytes(_data); 
		}

        /// <summary>
        /// Given a byte array will convert it to a string
        /// </summary>
        /// <param name="data">a byte array</param>
        public void FromBytes(byte[] data) 
        {
            // Replaces the held text entirely. The key is left unchanged.
            _data = System.Text.Encoding.Unicode.GetString(data);
        }

        public string Value
        {
            get
            {
                return _data;
            }
            set
            {
                _data = value;
            }
        }

        public string Key 
        {
            get
            {
                return _KeyValue;
            }
        }
	}
}
