using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Resources;
using Microsoft.Win32;

namespace Torvodex.Reporting.Common
{
	/// <summary>
	/// Branding strings (company, product names) from the OEM resource assemblies in the install
	/// folder: the custom assembly wins over the default one where it has the string.
	/// </summary>
	public class OemResources
	{
		private readonly List< ResourceManager > managers = new List< ResourceManager > ();

		public OemResources ( string path, string defaultAssembly, string customAssembly )
		{
			string custom = System.IO.Path.Combine ( path, customAssembly );
			if ( File.Exists ( custom ) )
				managers.Add ( Manager ( Assembly.LoadFrom ( custom ) ) );
			managers.Add ( Manager ( Assembly.LoadFrom ( System.IO.Path.Combine ( path, defaultAssembly ) ) ) );
		}

		private static ResourceManager Manager ( Assembly assembly )
		{
			foreach ( string name in assembly.GetManifestResourceNames () ) {
				if ( name.EndsWith ( ".resources" ) )
					return new ResourceManager ( name.Substring ( 0, name.Length - ".resources".Length ), assembly );
			}
			throw new InvalidOperationException ( "No resources in " + assembly.FullName );
		}

		public string GetString ( string id )
		{
			foreach ( ResourceManager manager in managers ) {
				string value = manager.GetString ( id );
				if ( value != null ) return value;
			}
			return null;
		}
	}

	/// <summary>Java runtime versions an application can ask for.</summary>
	public static class JavaVersion
	{
		public enum JavaMajorVersion
		{
			Java6 = 6,
			Java7 = 7,
			Java8 = 8
		}
	}

	/// <summary>An installed Java runtime: version and home folder.</summary>
	public class JavaVersionDescriptor
	{
		public JavaVersionDescriptor ( JavaVersion.JavaMajorVersion major, int update, string home )
		{
			Major = major;
			Update = update;
			Home = home;
		}

		public JavaVersion.JavaMajorVersion Major { get; private set; }
		public int Update { get; private set; }
		public string Home { get; private set; }
	}

	/// <summary>
	/// Finds the Java runtimes registered under HKLM\SOFTWARE\JavaSoft\Java Runtime Environment and
	/// picks the default one (CurrentVersion), if it meets the wanted minimum update of its major version.
	/// </summary>
	public class JavaDetector
	{
		private const string JreKey = "SOFTWARE\\JavaSoft\\Java Runtime Environment";
		private readonly JavaVersion.JavaMajorVersion minMajor;
		private readonly int minUpdate;
		private readonly string requester;

		public JavaDetector ( JavaVersion.JavaMajorVersion minMajor, int minUpdate, string requester )
		{
			this.minMajor = minMajor;
			this.minUpdate = minUpdate;
			this.requester = requester;
		}

		public JavaVersionDescriptor GetDefaultVersion ()
		{
			return Read ( null );
		}

		public JavaVersionDescriptor GetDefaultVersion ( JavaVersion.JavaMajorVersion major )
		{
			JavaVersionDescriptor current = Read ( null );
			if ( current == null || current.Major != major ) return null;
			if ( major == minMajor && current.Update < minUpdate ) return null;
			return current;
		}

		private static JavaVersionDescriptor Read ( string version )
		{
			using ( RegistryKey jre = Registry.LocalMachine.OpenSubKey ( JreKey ) ) {
				if ( jre == null ) return null;
				version = version ?? jre.GetValue ( "CurrentVersion" ) as string;
				if ( string.IsNullOrEmpty ( version ) ) return null;
				using ( RegistryKey key = jre.OpenSubKey ( version ) ) {
					if ( key == null ) return null;
					string home = key.GetValue ( "JavaHome" ) as string;
					// "1.7.0_13" or "1.7": the second number is the major version, after "_" the update.
					string[] parts = version.Split ( '.', '_' );
					int major, update = 0;
					if ( parts.Length < 2 || !int.TryParse ( parts[ 1 ], out major ) ) return null;
					if ( parts.Length > 3 ) int.TryParse ( parts[ 3 ], out update );
					return new JavaVersionDescriptor ( ( JavaVersion.JavaMajorVersion ) major, update, home );
				}
			}
		}
	}
}
