using System;
using System.IO;
using System.Text;
namespace Agora.Setup
{
    /// <summary>
    /// Every value is little endian as BinaryWriter writes it, and nothing carries a size or
    /// version marker, so readers and writers must agree field by field.
    /// </summary>
    public class VbDataReader
    {
        //These lengths do NOT correspond to any common specification; please do not use  these methods on new data.
        /////////////////////////////     Readers     /////////////////////////////

        /// <summary>VB strings can be longer than ints, but we
        ///  use ints as a limit for that.
        /// 
        /// gets the  VB version of a string prefixed with a two byte length field.   The length field has an out of bounds sentinel of -1 which meanss
        /// the four byte integer immediately after the first short value.
        /// 
        /// either he short value containing 2 bytes, or the value immediatlay following it that is 4 bytes long,
        /// according to the value of the first short field.
        /// </summary>
        public static string readString(BinaryReader br)
        {
            // A length of -1 switches to a four byte length; for example a 40000 character string
            // is written as FF FF followed by 40000 as an int.
            int len = br.ReadInt16();
            if (len == -1)
            {
                len = br.ReadInt32();
            }
            // Non-ASCII bytes decode as '?', and the writer likewise turns non-ASCII characters
            // into '?', so such text does not round-trip.
            return System.Text.ASCIIEncoding.ASCII.GetString(br.ReadBytes(len));
        }
        /// <summary>returns exactly two bytes</summary>
        public static short readShort(BinaryReader br)
        {
            return br.ReadInt16();
        }
        /// <summary>returns exactly  a 4 byte number</summary>
        public static int readInt(BinaryReader br)
        {
            return br.ReadInt32();
        }
        /// <summary>returns exactly an 8 byte number</summary>
        public static double readDouble(BinaryReader br)
        {
            return br.ReadDouble();
        }
        /// <summary>4 byte number</summary>
        public static float readSingle(BinaryReader br)
        {
            return br.ReadSingle();
        }
        /// <summary>8 byte number</summary>
        public static DateTime readDate(BinaryReader br)
        {
            // Stored as an OLE Automation date double, e.g. 0.0 reads back as 30 December 1899
            // midnight.
            return DateTime.FromOADate(br.ReadDouble());
        }
        public static long readLong(BinaryReader br)
        {
            return br.ReadInt64();
        }
        /// <summary>two byte</summary>
        public static bool readBool(BinaryReader br)
        {
            // Any non-zero two byte value reads as true; writing always uses 1 or 0.
            return br.ReadInt16() != 0;
        }

        /// <summary> Works through the code in Visual Basic module VBFixesUtilX.bas
        /// 
        /// First two bytes specify the type, then remaining bytes depend on the type.
        /// 
        /// VarField 8192 appears to indicate an array of someting
        /// The others that could be read are acc to vbvariants and some bad practices
        /// and some unclear implementations.
        /// 
        /// set to null remaining cases.
        /// </summary>
        public static object readVariant(BinaryReader br)
        {
            short type = br.ReadInt16();
            switch (type)
            {
                case 0: return null; //VAR_TERMINATE
                case 1: return null; //VAR_TERMINATE
                // Tags 2 and 3 read four and eight bytes, the same sizes writeVariant uses for
                // Int32 and Int64.
                case 2: return readInt(br); //VAR_INTEGER;
                case 3: return readLong(br);  //VAR_LONG;
                case 4: return readSingle(br); //VAR_SINGLE;
                case 5: return readDouble(br);  //VAR_DOUBLE;
                case 6: return null;  //VAR_CURRENT;
                case 7: return readDate(br); //VAR_DATE;
                case 8: return readString(br); //VAR_STRING;
                case 9: return null; //VAR_OBJECT;
                case 10: return null; //VAR_ERROR;
                // Type 11 reads two bytes through readBool, matching the two byte value
                // writeVariant emits for Boolean.
                case 11: bool ret = readBool(br); return ret;//VAR_BOOLEAN;
                case 12: return null; //VAR_VARIANT;
                case 13: return null; //VAR_DATAOBJECT;
                case 14: return null; //VAR_DECIMAL;
                case 17: byte ret2 = br.ReadByte(); return ret2;  //VAR_BYTE
                // Tags that return null without reading a payload leave any payload bytes in the
                // stream, so later fields would be read from the wrong place.
                case 8192: return null; //VAR_ARRAY;
            }
            return null;
        }

        /// <summary>the array bounds follow a two byte if they are not empty bounds, otherwise we have
        /// empty  LBound -1, -1 UBound.   If we have sensible bounds the UBOUND FOLLOWS LBOUND.
        /// Both are four byte integers.
        /// 
        /// lBound and uBound are output parameters.
        /// </summary>
        public static void getArrayBounds(BinaryReader br, ref int lBound, ref int uBound)
        {
            // A zero short means no bounds follow; any other value means two ints follow.
            short lbValue = readShort(br);
            if (lbValue == 0) //the array is empty
            {
                lBound = -1; uBound = -1;
                return;
            }
            // Upper bound comes before lower bound in the file, the reverse of the parameter
            // order.
            uBound = br.ReadInt32();
            lBound = br.ReadInt32();
            return;
        }
        /////////////////////////////     Writers     /////////////////////////////

        /// <summary>Length is a 2 byte short  if it the length is 32767 bytes or less , else a 4 byte integer
        /// after writing the value 0xFFFF. </summary>
        public static void writeString(string val, BinaryWriter bw)
        {
            // Uses character count as the length, which equals the byte count only because ASCII
            // encodes one byte per character.
            int len = val.Length;
            // Lengths up to 32767 fit the short prefix; longer ones need the -1 sentinel and a
            // four byte length.
            if (len > Int16.MaxValue)
            {
                bw.Write((short)(-1));
                bw.Write(len);
            }
            else
            {
                bw.Write((short)len);
            }
            bw.Write(System.Text.ASCIIEncoding.ASCII.GetBytes(val));
        }
        /// <summary>returns exactly two bytes</summary>
        public static void write(short val, BinaryWriter bw)
        {
            bw.Write(val);
        }
        /// <summary>returns exactly 4 bytes</summary>
        public static void write(int val, BinaryWriter bw)
        {
            bw.Write(val);
        }

        /// <summary>returns exactly 8 bytes</summary>
        public static void write(long val, BinaryWriter bw)
        {
            bw.Write(val);
        }
        /// <summary>returns exactly 4 bytes</summary>
        public static void write(float val, BinaryWriter bw)
        {
            bw.Write(val);
        }
        /// <summary>returns exactly 8 bytes</summary>
        public static void write(double val, BinaryWriter bw)
        {
            bw.Write(val);
        }

        /// <summary>returns exactly 8 bytes</summary>
        public static void writeDate(DateTime val, BinaryWriter bw)
        {
            bw.Write(val.ToOADate());
        }

        /// <summary>returns exactly 2 bytes</summary>
        public static void write(bool val, BinaryWriter bw)
        {
            if (val)
            {
                bw.Write((short)1);
            }
            else
            {
                bw.Write((short)0); //we write a 0 for false in all cases.
            }

        }

        /// <summary> Works through the code in Visual Basic module VBFixesUtilX.bas  Ported to this class
        /// First two bytes specify the type, then remaining bytes depend on the type.
        /// we allow the Int32, Int64, Single, Double, Date, String, Boolean and Byte cases only.
        /// </summary> 
        public static void writeVariant(object val, BinaryWriter bw)
        {
            // Null is written as tag 0 with no payload, which readVariant turns back into null.
            if (val == null)
            {
                bw.Write((short)0);
                return;
            }
            // Switches on the type's short name, so only these exact CLR types are encoded.
            switch (val.GetType().Name)
            {
                case "Int32": bw.Write((short)2);//VAR_INTEGER;
                    bw.Write((int)val); return;
                case "Int64": bw.Write((short)3);//VAR_LONG;
                    bw.Write((long)val); return;
                case "Single": bw.Write((short)4);//VAR_SINGLE;
                    bw.Write((float)val); return;
                case "Double": bw.Write((short)5);//VAR_DOUBLE;
                    bw.Write((double)val); return;
                case "DateTime": bw.Write((short)7);//VAR_DATE;
                    writeDate((DateTime)val, bw); return;
                case "String": bw.Write((short)8); //VAR_STRING;
                    writeString((string)val, bw); return;
                case "Boolean": bw.Write((short)11);//VAR_BOOLEAN;
                    // write(bool) emits two bytes, matching readVariant's type 11 read through
                    // readBool.
                    write((bool)val, bw); return;
                case "Byte": bw.Write((short)17);//VAR_BYTE;
                    bw.Write((byte)val); return;
            }
            // Any other type writes nothing at all, not even a tag, so the variant count in the
            // file drops by one.
            return;
        }

        /// <summary>in the case of an empty bounds result (lBound = -1) we will
        /// only write one two byte value with a value of 0;  Otherwise we write a two byte value of 1, then the array bounds in 
        /// the order UPPER_BOUND  then LOWER_BOUND;   They are both 4 byte integers.
        /// </summary>
        public static void writeArrayBounds(int lBound, int uBound, BinaryWriter bw)
        {
            // Only lBound == -1 produces the empty form; an upper bound below the lower bound is
            // still written as a normal bounds block.
            if (lBound == -1)
            {
                write((short)0, bw);
                return;
            }
            write((short)1, bw);
            write(uBound, bw);
            write(lBound, bw);
        }
    }
}
