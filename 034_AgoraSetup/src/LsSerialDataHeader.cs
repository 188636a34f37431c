using System;
using System.IO;

namespace Agora.Setup
{
    /// <summary>
    /// Marks the start of a section: tag, a two byte type code from LS_SERIAL_DATA_HEADER_TYPE and
    /// a four byte index.
    /// </summary>
    [Serializable]
    internal class LsSerialDataHeader
    {
        /// <summary>
        /// Nothing here checks the tag or type on read; they are returned as found.
        /// </summary>
        public string tag;
        public short dataType;
        public int index;

        /// <summary>Bytes like a VB binary reader see VB BinaryReader of Agora Setup</summary>
        public static LsSerialDataHeader readObject(BinaryReader br)
        {
            LsSerialDataHeader ret = new LsSerialDataHeader();
            ret.tag = VbDataReader.readString(br);
            ret.dataType = VbDataReader.readShort(br);
            ret.index = VbDataReader.readInt(br);
            return ret;
        }

        /// <summary>Bytes like a VB binary writer see VB BinaryReader of Agora Setup</summary>
        public static void writeObject(LsSerialDataHeader val, BinaryWriter bw)
        {
            VbDataReader.writeString(val.tag, bw);
            VbDataReader.write(val.dataType, bw);
            VbDataReader.write(val.index, bw);
        }
    }
}
