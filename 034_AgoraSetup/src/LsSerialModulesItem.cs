/*
 * Holds one licensed module record and turns it to and from its binary layout through
 * VbDataReader. readObject and writeObject walk the fields in the same order, so that order is the
 * file format. The fixed-size arrays give every record the same number of ints, flags and
 * variants, while the strings and variants vary in length.
 */
using System;
using System.IO;

namespace Agora.Setup
{
    [Serializable]
    internal class LsSerialModulesItem
    {
        // equivalent of VB structure
        public string description = "";
        /// <summary>
        /// Strings default to empty rather than null because writeString reads val.Length, so a
        /// fresh item can be written without setting every field.
        /// </summary>
        public string createdBy = "";
        public DateTime createdOn;
        public string comments = "";
        /// <summary>
        /// Four bytes here, unlike the two-byte brandID in the file header.
        /// </summary>
        public int brandID;
        public short serialID;
        public short moduleID;
        public string serialKey = "";
        public DateTime expiryDate;
        public string licensee = "";
        public string licenseeNo = "";
        public string softwareSupplier = "";
        public string AuthorProductRegistration = "";
        public bool userConcurrentMode;   // true = users-concurrent mode; false = vip licencing mode
        /// <summary>
        /// There are 21 slots, but index 0 is never read or written, so 20 ints (80 bytes) go to
        /// the stream.
        /// </summary>
        public int[] userMax = new int[21];   // used for users-concurrent mode; otherwise ignored
        /// <summary>
        /// Each flag is written as a 2-byte short of 0 or 1, so the 40 flags take 80 bytes; on
        /// read, any nonzero short is true.
        /// </summary>
        public bool[] subModuleEnabled = new bool[40];   // used for vip licencing mode
        public int reserved1;
        public string productCode = "";  // product code
        public string reserved3 = "";
        public DateTime reserved4;
        /// <summary>
        /// There are 200 variant slots, each written with a 2-byte type tag first; null slots are
        /// stored as tag 0.
        /// </summary>
        public object[] appExpiryDate = new object[200];
        /// <summary>
        /// Not part of the stream: readObject leaves it at its default of true, and writeObject
        /// never writes it.
        /// </summary>
        public bool selected = true;

        /// <summary>Bytes like a VB binary reader see VB BinaryReader of Agora Setup</summary>
        public static LsSerialModulesItem readObject(BinaryReader br)
        {
            LsSerialModulesItem ret = new LsSerialModulesItem();
            ret.description = VbDataReader.readString(br);
            ret.createdBy = VbDataReader.readString(br);
            ret.createdOn = VbDataReader.readDate(br);
            ret.comments = VbDataReader.readString(br);
            ret.brandID = VbDataReader.readInt(br);
            ret.serialID = VbDataReader.readShort(br);
            ret.moduleID = VbDataReader.readShort(br);
            ret.serialKey = VbDataReader.readString(br);
            ret.expiryDate = VbDataReader.readDate(br);
            ret.licensee = VbDataReader.readString(br);
            ret.licenseeNo = VbDataReader.readString(br);
            ret.softwareSupplier = VbDataReader.readString(br);
            ret.AuthorProductRegistration = VbDataReader.readString(br);
            ret.userConcurrentMode = VbDataReader.readBool(br);
            // Starts at 1 to match the writer; starting at 0 would read one int too many and shift
            // every later field.
            for (int i = 1; i < ret.userMax.Length; i++)
            {
                ret.userMax[i] = VbDataReader.readInt(br);
            }
            for (int i = 0; i < ret.subModuleEnabled.Length; i++)
            {
                ret.subModuleEnabled[i] = VbDataReader.readBool(br);
            }
            ret.reserved1 = VbDataReader.readInt(br);
            ret.productCode = VbDataReader.readString(br);
            ret.reserved3 = VbDataReader.readString(br);
            ret.reserved4 = VbDataReader.readDate(br);
            for (int i = 0; i < ret.appExpiryDate.Length; i++)
            {
                ret.appExpiryDate[i] = VbDataReader.readVariant(br);
            }
            return ret;
        }

        /// <summary>Bytes like a VB binary writer see VB BinaryReader of Agora Setup</summary>
        public static void writeObject(LsSerialModulesItem val, BinaryWriter bw)
        {
            VbDataReader.writeString(val.description, bw);
            VbDataReader.writeString(val.createdBy, bw);
            VbDataReader.writeDate(val.createdOn, bw);
            VbDataReader.writeString(val.comments, bw);
            VbDataReader.write(val.brandID, bw);
            VbDataReader.write(val.serialID, bw);
            VbDataReader.write(val.moduleID, bw);
            VbDataReader.writeString(val.serialKey, bw);
            VbDataReader.writeDate(val.expiryDate, bw);
            VbDataReader.writeString(val.licensee, bw);
            VbDataReader.writeString(val.licenseeNo, bw);
            VbDataReader.writeString(val.softwareSupplier, bw);
            VbDataReader.writeString(val.AuthorProductRegistration, bw);
            VbDataReader.write(val.userConcurrentMode, bw);
            for (int i = 1; i < val.userMax.Length; i++)
            {
                VbDataReader.write(val.userMax[i], bw);
            }
            // The hard-coded 40 equals subModuleEnabled's length, which keeps it in step with the
            // reader's loop over Length.
            for (int i = 0; i < 40; i++)
            {
                VbDataReader.write(val.subModuleEnabled[i], bw);
            }
            VbDataReader.write(val.reserved1, bw);
            VbDataReader.writeString(val.productCode, bw);
            VbDataReader.writeString(val.reserved3, bw);
            VbDataReader.writeDate(val.reserved4, bw);
            for (int i = 0; i < 200; i++)
            {
                // When softwareSupplier is "1", each non-null entry is also printed to the console
                // as a long date. The cast needs every such entry to be a DateTime; any other type
                // throws before its slot is written.
                if (val.appExpiryDate[i] != null && val.softwareSupplier == "1")
                {
                    Console.WriteLine(((DateTime)val.appExpiryDate[i]).ToLongDateString());
                }
                VbDataReader.writeVariant(val.appExpiryDate[i], bw);
            }
        }
    }
}
