/*
 * Holds the leading header record of a serial file and turns it to and from its binary layout
 * through VbDataReader, one field at a time. readObject and writeObject visit the fields in the
 * same order, so the order of those statements is the byte layout. Adding, removing or moving a
 * field means changing both methods together, or every later field in the file is read from the
 * wrong offset.
 */
using System;
using System.IO;

namespace Agora.Setup
{
    [Serializable]
    internal class LsSerialFileHeader
    {
        public string fileType;
        public double fileVersion;
        public string minimumAgoraVersion;
        public string createdBy;
        /// <summary>
        /// Stored as an 8-byte OLE Automation date: written with ToOADate and read back with
        /// FromOADate.
        /// </summary>
        public DateTime createdOn;
        public string licenceeNo;
        /// <summary>
        /// Two bytes here, unlike the four-byte brandID of each module item.
        /// </summary>
        public short brandID;
        public string comments;
        public string password;
        public string restrictToDomainOrUser;
        public int reserved1;
        public string reserved2;
        public string reserved3;
        public DateTime reserved4;
        /// <summary>
        /// Always 200 slots, and both loops assume exactly this length; a null slot is written as a
        /// type tag of 0 and reads back as null.
        /// </summary>
        public object[] reserved5 = new object[200];

        /// <summary>Bytes like a VB binary reader see VB BinaryReader of Agora Setup</summary>
        public static LsSerialFileHeader readObject(BinaryReader br)
        {
            LsSerialFileHeader ret = new LsSerialFileHeader();
            // Each string is ASCII with a length prefix: "ABC" takes a 2-byte length of 3 plus 3
            // bytes, while lengths above 32767 use a -1 marker and then a 4-byte length.
            ret.fileType = VbDataReader.readString(br);
            ret.fileVersion = VbDataReader.readDouble(br);
            ret.minimumAgoraVersion = VbDataReader.readString(br);
            ret.createdBy = VbDataReader.readString(br);
            ret.createdOn = VbDataReader.readDate(br);
            ret.licenceeNo = VbDataReader.readString(br);
            ret.brandID = VbDataReader.readShort(br);
            ret.comments = VbDataReader.readString(br);
            ret.password = VbDataReader.readString(br);
            ret.restrictToDomainOrUser = VbDataReader.readString(br);
            ret.reserved1 = VbDataReader.readInt(br);
            ret.reserved2 = VbDataReader.readString(br);
            ret.reserved3 = VbDataReader.readString(br);
            ret.reserved4 = VbDataReader.readDate(br);
            // Each of the 200 variants starts with a 2-byte type tag, and several tags come back
            // as null rather than a value.
            for (int i = 0; i < 200; i++)
            {
                ret.reserved5[i] = VbDataReader.readVariant(br);
            }
            return ret;

        }

        /// <summary>Bytes like a VB binary writer see VB BinaryReader of Agora Setup</summary>
        public static void writeObject(LsSerialFileHeader val, BinaryWriter bw)
        {
            // Mirrors readObject field for field; a null string field throws here, since
            // writeString reads its Length.
            VbDataReader.writeString(val.fileType, bw);
            VbDataReader.write(val.fileVersion, bw);
            VbDataReader.writeString(val.minimumAgoraVersion, bw);
            VbDataReader.writeString(val.createdBy, bw);
            VbDataReader.writeDate(val.createdOn, bw);
            VbDataReader.writeString(val.licenceeNo, bw);
            VbDataReader.write(val.brandID, bw);
            VbDataReader.writeString(val.comments, bw);
            VbDataReader.writeString(val.password, bw);
            VbDataReader.writeString(val.restrictToDomainOrUser, bw);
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
