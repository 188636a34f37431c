using System;
using System.IO;

namespace Agora.Setup
{
    /// <summary>
    /// Layout is file header, a data header, the module list, then a closing data header; the order
    /// must be the same when reading and writing.
    /// </summary>
    [Serializable]
    internal class LsSerialWork
    {
        public LsSerialFileHeader fileHeader;
        public LsSerialDataHeader dataHeader1;
        public LsSerialModules details;
        public LsSerialDataHeader dataHeader2;

        /// <summary>Bytes like a VB binary reader see VB BinaryReader of Agora Setup</summary>
        public static LsSerialWork readObject(BinaryReader br)
        {
            LsSerialWork ret = new LsSerialWork();
            ret.fileHeader = LsSerialFileHeader.readObject(br);
            ret.dataHeader1 = LsSerialDataHeader.readObject(br);
            ret.details = LsSerialModules.readObject(br);
            ret.dataHeader2 = LsSerialDataHeader.readObject(br);
            return ret;
        }

        /// <summary>Bytes like a VB binary writer see VB BinaryReader of Agora Setup</summary>
        public static void writeObject(LsSerialWork val, BinaryWriter bw)
        {
            LsSerialFileHeader.writeObject(val.fileHeader, bw);
            LsSerialDataHeader.writeObject(val.dataHeader1, bw);
            LsSerialModules.writeObject(val.details, bw);
            LsSerialDataHeader.writeObject(val.dataHeader2, bw);
        }
    }
}
