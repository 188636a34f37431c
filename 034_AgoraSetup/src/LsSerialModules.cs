/*
 * Reads and writes the list of module records that sits between the two data headers. The record
 * is a count, then array bounds, then the items themselves, then a reserved tail. On read the item
 * array is sized from the bounds, not from count.
 */
using System;
using System.IO;

namespace Agora.Setup
{
    [Serializable]
    internal class LsSerialModules
    {
        public short count;
        public LsSerialModulesItem[] item;
        public int reserved1;
        public string reserved2;
        public string reserved3;
        public DateTime reserved4;
        public object[] reserved5 = new object[200];

        /// <summary>Bytes like a VB binary reader see VB BinaryReader of Agora Setup</summary>
        public static LsSerialModules readObject(BinaryReader br)
        {
            int lbound = -1;
            int ubound = -1;
            LsSerialModules ret = new LsSerialModules();
            // count is read on its own and is not checked against the bounds that follow.
            ret.count = VbDataReader.readShort(br);
            VbDataReader.getArrayBounds(br, ref lbound, ref ubound);
            // The bounds are taken as 1-based, so ubound is the item count. An empty-array marker
            // gives ubound -1, which Math.Max turns into a zero-length array.
            ret.item = new LsSerialModulesItem[Math.Max(ubound, 0)];
            for (int i = 0; i < ubound; i++)
            {
                ret.item[i] = LsSerialModulesItem.readObject(br);
            }
            ret.reserved1 = VbDataReader.readInt(br);
            ret.reserved2 = VbDataReader.readString(br);
            ret.reserved3 = VbDataReader.readString(br);
            ret.reserved4 = VbDataReader.readDate(br);
            for (int i = 0; i < 200; i++)
            {
                ret.reserved5[i] = VbDataReader.readVariant(br);
            }
            return ret;
        }

        /// <summary>Bytes like a VB binary writer see VB BinaryReader of Agora Setup</summary>
        public static void writeObject(LsSerialModules val, BinaryWriter bw)
        {
            VbDataReader.write(val.count, bw);
            // Written as lower bound 1 and upper bound count: count 3 gives flag 1, then 3, then
            // 1. item must hold at least count entries, and count 0 reads back as an empty array.
            VbDataReader.writeArrayBounds(1, val.count, bw);
            for (int i = 0; i < val.count; i++)
            {
                LsSerialModulesItem.writeObject(val.item[i], bw);
            }
            VbDataReader.write(val.reserved1, bw);
            VbDataReader.writeString(val.reserved2, bw);
            VbDataReader.writeString(val.reserved3, bw);
            VbDataReader.writeDate(val.reserved4, bw);
            for (int i = 0; i < 200; i++)
            {
                VbDataReader.writeVariant(val.reserved5[i], bw);
            }
        }
    }
}
