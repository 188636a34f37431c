/*
 * Static helpers shared by the report desk code. They cover quoting text and formatting dates for
 * SQL literals per database hint, reading and writing files and uniquely named temp files, and
 * resolving long path names through kernel32. They also generate clock-based unique IDs, check and
 * extract password-protected zip files, produce random integers and SHA-256 hashes, and apply a
 * reversible byte scramble to password strings. UniqueID keeps static counter state between calls,
 * and EncryptPWD and DecryptPWD must stay exact inverses of each other.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.IO;
using Microsoft.Win32;
using System.Resources;
using Ionic.Zip;
using System.Security.Cryptography;

namespace Agora.ReportDesk.Common
{
	public sealed class ReportDeskCommon
	{
		public static string ReportDeskTitle = "Report Desk";

		[DllImport("kernel32.dll")]
		private static extern uint GetLongPathName(string shortname, StringBuilder longnamebuff, uint buffersize);	

		public static bool IsModifierDown(string mod)
		{
			// Compares case-insensitively against the text of Control.ModifierKeys; for example,
			// "shift" matches "Shift, Control".
			return !(Control.ModifierKeys.ToString().ToLower().IndexOf(mod.ToLower())==-1);
		}

		public static string MakeDatabaseSafe(ReportDeskDBHints hint, string value)
		{
			// Doubles single quotes for every hint; only Oracle also turns an empty string into a
			// single space.
			if(hint==ReportDeskDBHints.Oracle)
			{
				if(value.Length==0) 
					return " ";
				return value.Replace("'","''");
			}
			return value.Replace("'","''");
		}

		public static bool IsExtensionDefined(string extension)
		{
			if(extension=="") return false;
			try
			{
				// True when HKEY_CLASSES_ROOT has a subkey with this name, such as ".pdf".
				// Registry exceptions give false.
				RegistryKey k = Registry.ClassesRoot.OpenSubKey(extension);		
				return k!=null;
			}
			catch(Exception)
			{
				return false;
			}
		}

		public static string MakeDatabaseSafe(ReportDeskDBHints hint, DateTime date)
		{
			switch(hint)
			{
				case ReportDeskDBHints.Oracle:
				case ReportDeskDBHints.MYSQL:
                    // Oracle and MySQL get yyyy-MM-dd HH:mm:ss; every other hint falls through to
                    // the compact form below.
                    return date.ToString("yyyy-MM-dd HH:mm:ss");
				case ReportDeskDBHints.SQLServer:
				default:
					string str="";
					str+=date.Year;
					// Builds yyyyMMdd HH:mm:ss by adding a leading zero to each part below 10
					// (month 3 becomes "03"); the year is not padded.
					if(date.Month<10) str+="0";
					str+=date.Month;
					if(date.Day<10) str+="0";
					str+=date.Day;
					str+=" ";
					if(date.Hour<10) str+="0";
					str+=date.Hour;
					str+=":";
					if(date.Minute<10) str+="0";
					str+=date.Minute;
					str+=":";
					if(date.Second<10) str+="0";
					str+=date.Second;
					return str;
			}
		}

		public static string ToLongPathName(string shortName)
		{
			try
			{
				StringBuilder sbBuffer = new StringBuilder(256);
				uint bufferSize = (uint) sbBuffer.Capacity;
				// Returns whatever the API wrote into the 256-character buffer; only an exception
				// from the call itself falls back to the input.
				GetLongPathName(shortName,sbBuffer,bufferSize);
				return sbBuffer.ToString();
			}
			catch(Exception)
			{
				return shortName;
			}
		}

		public static void WriteStreamToFile(Stream source, string filename)
		{
			// An existing file is left untouched. Bytes are copied from the stream's current
			// position for Length iterations, so the stream should start at position 0.
			if(File.Exists(filename)) return;
			BinaryWriter output = new BinaryWriter(File.OpenWrite(filename));
			for(int i = 0; i<source.Length; i++)
			{
				output.Write((byte)source.ReadByte()); 
			}
			output.Close();
		}

		public static void WriteDataToFile(byte[] data, string filename)
		{
			// Creates the parent folder when needed. The old file is deleted first because
			// File.OpenWrite does not truncate, and shorter data would otherwise leave stale
			// trailing bytes.
			if(!Directory.Exists(filename))
			{
				Directory.CreateDirectory(Path.GetDirectoryName(filename));
			}
			File.Delete(filename);
			BinaryWriter output = new BinaryWriter(File.OpenWrite(filename));
			output.Write(data);
			output.Close();
		}

		public static void WriteDataToFile(ReportDeskBlob blob, string filename, string securityPassword)
		{
			// The password goes straight to the blob, so a wrong one throws before any file is
			// created.
			WriteDataToFile(blob.GetBinaryData(securityPassword),filename);
		}

		public static byte[] GetBinaryData(string filename)
		{
			if(!File.Exists(filename))
			{
				throw new Exception("File '"+filename+"' Cannot Be Found.");
			}
			FileStream stream = File.OpenRead(filename);
			byte[] data = new byte[stream.Length];
			stream.Read(data,0,data.Length);
			stream.Close();
			return data;
		}

		public static string WriteDataToTempFile(byte[] data, string filename)
		{
			string myName = Path.GetTempPath()+filename;
			int count=1;
			if(File.Exists(myName))
			{
				while(File.Exists(myName))
				{
					// Tries name_1.ext, name_2.ext and so on until a free name is found; for
					// example, if r.pdf exists, the result is r_1.pdf.
					myName = Path.GetTempPath()+Path.GetFileNameWithoutExtension(filename)+"_"+count+Path.GetExtension(filename);
					count++;
				}
			}
			WriteDataToFile(data, myName);
			return myName;
		}

		public static string WriteDataToTempFile(string buffer, string ext, string subFolder)
		{
			// Builds %TEMP%[\subFolder]\RD_TMP_<UniqueID>.<ext>; the extension is accepted with or
			// without its leading dot.
			string myName = (System.Environment.GetEnvironmentVariable("TEMP")+(subFolder.Equals("")?"":("\\"+subFolder))+"\\RD_TMP_"+UniqueID()+(ext.StartsWith(".")?ext:("."+ext)));
			if(!Directory.Exists(myName))
			{
				Directory.CreateDirectory(Path.GetDirectoryName(myName));
			}
			WriteDataToFile(Encoding.UTF8.GetBytes(buffer), myName);
			return myName;
		}

		public static string WriteDataToTempFile(string buffer, string ext)
		{
			return WriteDataToTempFile(buffer,ext,"");
		}

		/// <summary>
		/// Shared state between UniqueID calls: the last clock prefix seen and a fractional counter
		/// that restarts at .0001 when the prefix changes.
		/// </summary>
		private static decimal _counter = new decimal(.0001);
		private static decimal _inc = new decimal(.0001);
		private static string _lastTimePortion="";
		public static decimal UniqueID()
		{
			// Keeps the first 13 digits of the tick count, which drops the last five digits of an
			// 18-digit count (about 10 ms). Calls within one window add .0001 each, e.g.
			// 1234567890123.0001, then .0002.
			string newTicks = DateTime.Now.Ticks.ToString().Substring(0,13);
			if(_lastTimePortion.Equals(newTicks))
			{
				_counter = _counter+_inc;
			}
			else
			{
				_counter= new decimal(.0001);
			}
			_lastTimePortion = newTicks;
			return decimal.Parse(newTicks)+decimal.Round(_counter,4);
		}

		public static bool IsPasswordIsValidForZip(string zipFilePath, string zipFileName, string password, params string[] filesToUnzip)
		{
			try
			{
				// The path and name are joined with no separator, so the path needs a trailing
				// backslash. Each file entry is extracted to Stream.Null only to force the
				// password check.
				using (ZipFile zip = ZipFile.Read(zipFilePath+zipFileName))
				{
					zip.Password=password;
					foreach (ZipEntry entry in zip)
					{
						if (!entry.IsDirectory) entry.Extract(Stream.Null);
					}
				}
				return true;
			}
			catch(BadPasswordException)
			{
				// Only a wrong password gives false; other errors, such as a missing file,
				// propagate to the caller.
				return false;
			}
		}

		public static void UncompressFile(string zipFilename, string destinationFolder, string password, bool replaceFiles, params string[] filesToUnzip)
		{
			using (ZipFile zip = ZipFile.Read(zipFilename))
			{
				zip.Password=password;
				ExtractExistingFileAction action = replaceFiles ? ExtractExistingFileAction.OverwriteSilently : ExtractExistingFileAction.DoNotOverwrite;
				// A null or empty filter list extracts everything. Otherwise each filter is
				// applied separately, and replaceFiles chooses overwriting or skipping.
				if (filesToUnzip == null || filesToUnzip.Length == 0)
					zip.ExtractAll(destinationFolder, action);
				else
					foreach (string filter in filesToUnzip)
						zip.ExtractSelectedEntries(filter, null, destinationFolder, action);
			}
		}

		public static int GenerateRandomNumberBetween(int lower, int upper)
		{
			try
			{
				int small = 0;
				int big = 0;
				// The bounds may be given in either order. The result lies in [small, big), so
				// (10,5) gives 5 to 9, and equal bounds return that value.
				if(lower<upper)
				{
					small = lower;
					big = upper;
				}
				else
				{
					big = lower;
					small = upper;
				}
				double randomNumberBetweenZeroAndOne = new System.Random().NextDouble();
				int differenceBetween = (int)((big-small)*randomNumberBetweenZeroAndOne);
				return small+differenceBetween;
			}
			catch (System.Exception)
			{
				return lower;
			}
		}

		public static int GenerateRandomNumberBelow(int upper)
		{
			return GenerateRandomNumberBetween(0,upper);
		}

		public static string HashValue(string value)
		{
			SHA256Managed cryptoTransform = new SHA256Managed();
			// Hashes the UTF-8 bytes with SHA-256 and returns 44 Base64 characters.
			return Convert.ToBase64String(cryptoTransform.ComputeHash(Encoding.UTF8.GetBytes(value)));
		}

		public static string DecryptPWD(string Buffer, string secPassword)
		{
			if(!secPassword.Equals("ENCRYPTION_SECURITY_PASSWORD_PLACEHOLDER"))
			{
				throw new Exception("Invalid Encryption Password");
			}

			// Null and empty input both give "", matching EncryptPWD.
			if(Buffer==null) return "";
			if(Buffer.Equals("")) return "";
			byte[] ByteArray = Encoding.UTF8.GetBytes(Buffer);
	 
			byte[] TempArray = new byte[ByteArray.Length];
			byte x,temp,borrow;
			int counter = 0;

			// byte switcheroo (1,2,3)->(3,2,1)
			for(int i=0;i<ByteArray.Length;i+=3)
			{
				// Only complete triples are swapped, so one or two trailing bytes stay in place.
				// The swap is its own inverse, which is why Decrypt does it first while Encrypt
				// does it last.
				if(i+2<ByteArray.Length)
				{
					temp = ByteArray[i];
					ByteArray[i]=ByteArray[i+2];
					ByteArray[i+2]=temp;
				}
			}

			// byte transposition 
			for(int i=ByteArray.Length-1;i>=0;i--)
			{
				x=ByteArray[i];
				// Reads bytes in reverse order and maps 64–94 to 190−x, 96–126 to 158−x and 32–62
				// to 126−x. Other bytes, such as 63 and 95, are kept. This undoes EncryptPWD; for
				// example, 61 maps back to 65.
				if(x>=64 && x<=94){
					borrow = (byte)(94-x);
					x=(byte)(96+borrow);
				}else if(x>=96 && x<=126){
					borrow = (byte)(126-x);
					x=(byte)(32+borrow);
				}else if(x>=32 && x<=62){
					borrow = (byte)(62-x);
					x=(byte)(64+borrow);
				}
				TempArray[counter]=x;
				counter++;
			}

			// done
			return Encoding.UTF8.GetString(TempArray);
		}

		public static string EncryptPWD(string Buffer, string secPassword)
		{
			if(!secPassword.Equals("ENCRYPTION_SECURITY_PASSWORD_PLACEHOLDER"))
			{
				throw new Exception("Invalid Encryption Password");
			}

			if(Buffer==null) return "";
			if(Buffer.Equals("")) return "";
			byte[] ByteArray = Encoding.UTF8.GetBytes(Buffer);
	 
			byte[] TempArray = new byte[ByteArray.Length];
			byte x,temp,borrow;
			int counter = 0;

			// byte transposition		
			for(int i=ByteArray.Length-1;i>=0;i--){
				x=ByteArray[i];
				// Maps 64–94 to 126−x, 96–126 to 190−x and 32–62 to 158−x while reversing the
				// order. For example, "AB" (65,66) becomes 60,61, or "<=", which is too short for
				// the swap below.
				if(x>=64 && x<=94){
					borrow = (byte)(94-x);
					x=(byte)(32+borrow);
				}else if(x>=96 && x<=126){
					borrow = (byte)(126-x);
					x=(byte)(64+borrow);
				}else if(x>=32 && x<=62){
					borrow = (byte)(62-x);
					x=(byte)(96+borrow);
				}
				TempArray[counter]=x;
				counter++;
			}

			// byte switch-a-roo (1,2,3)->(3,2,1)
			for(int i=0;i<TempArray.Length;i+=3)
			{
				if(i+2<TempArray.Length)
				{
					temp = TempArray[i];
					TempArray[i]=TempArray[i+2];
					TempArray[i+2]=temp;
				}
			}

			// done
			return Encoding.UTF8.GetString(TempArray);
		}
	}
}
