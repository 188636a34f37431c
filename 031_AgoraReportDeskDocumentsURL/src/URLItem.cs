using System;
using System.Reflection;
using System.IO;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Net;
using System.Timers;

namespace Agora.ReportDesk.Documents.URL
{
	public class URLItem
	{
		private string _URL;
		private string _IconResouceFile;
		private int _IconResourceIndex;

		[DllImport("shell32.dll", EntryPoint = "ExtractIcon", CharSet = CharSet.Auto)]
		public static extern IntPtr ExtractIcon(IntPtr hInstance, string path, int index);

		internal const string URLDefaultIconResource = "\\url.dll";

		public URLItem()
		{
			// Empty strings rather than null, since BinaryWriter.Write(string) throws on null.
			_URL = "";
			_IconResouceFile = "";
			_IconResourceIndex = 0;
		}

		public byte[] ToBytes()
		{
			MemoryStream ms = new MemoryStream();
			BinaryWriter bw = new BinaryWriter(ms);
			// Each string is written with a length prefix, then the index as four bytes; FromBytes
			// reads them back in exactly this order.
			bw.Write(_URL);
			bw.Write(_IconResouceFile);
			bw.Write(_IconResourceIndex);

			return ms.ToArray();
		}

		public static URLItem FromBytes(byte[] data)
		{
			URLItem item = new URLItem();

			MemoryStream ms = new MemoryStream(data);
			BinaryReader br = new BinaryReader(ms);

			item.URL = br.ReadString();
			item.IconResourceFile = br.ReadString();
			item.IconResourceIndex = br.ReadInt32();

			return item;
		}

		public Icon GetIcon()
		{
			// Check whether icon resource references a file
			try
			{
				if (File.Exists(_IconResouceFile))
				{
                    IntPtr icon = URLItem.ExtractIcon(System.Runtime.InteropServices.Marshal.GetHINSTANCE(Assembly.GetExecutingAssembly().GetModules()[0]), _IconResouceFile, _IconResourceIndex);
					return Icon.FromHandle(icon);
				}
				else
				{
					// Check whether icon is a HTTP file on the web
					if (_IconResouceFile.ToLower().StartsWith("http://"))
					{
						WebRequest webRequest = WebRequest.Create(_IconResouceFile);
						HttpWebRequest webHTTPRequest = webRequest as HttpWebRequest;
						// Timeout (1 second) limits the wait for the response, and
						// ReadWriteTimeout limits reading the image stream.
						webHTTPRequest.Timeout = 1000;
						webHTTPRequest.ReadWriteTimeout = 3000;	// 3 seconds

						using (HttpWebResponse responseWeb = webRequest.GetResponse() as HttpWebResponse)
						{
							Bitmap bitmap = (Bitmap)Image.FromStream(responseWeb.GetResponseStream());
							return Icon.FromHandle(bitmap.GetHicon());
						}
					}
					else
					{
						return DefaultIcon;
					}
				}
			}
			catch (Exception)
			{
				return DefaultIcon;
			}
		}

		public static Icon DefaultIcon
		{
			get
			{
                IntPtr icon;
				try
				{
					// Takes icon 0 of url.dll in the system directory; shell32 is loaded on the
					// first call, which is where DllNotFoundException would arise.
					icon = URLItem.ExtractIcon(System.Runtime.InteropServices.Marshal.GetHINSTANCE(Assembly.GetExecutingAssembly().GetModules()[0]), Environment.SystemDirectory + URLDefaultIconResource, 0);
				}
				catch (DllNotFoundException)
				{
					// no shell32 (and no url.dll) off Windows: the system's application icon
					return SystemIcons.Application;
				}
				return Icon.FromHandle(icon);
			}
		}

		public int IconResourceIndex
		{
			get
			{
				return _IconResourceIndex;
			}
			set
			{
				_IconResourceIndex = value;
			}
		}

		public string IconResourceFile
		{
			get
			{
				return _IconResouceFile;
			}
			set
			{
				_IconResouceFile = value;
			}
		}

		public string URL
		{
			get
			{
				return _URL;
			}
			set
			{
				_URL = value;
			}
		}
	}
}
