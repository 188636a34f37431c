/*
 * Describes an installed application of a given ApplicationType by drawing on three sources: the
 * machine registry for install locations, the assembly holding ApplicationInfo for version
 * numbers, and OEM resource assemblies for company and product texts. The constructor stores the
 * type, resolves Path from the registry, and then loads OemResources from that folder using a
 * default and a custom assembly file name chosen by type. Every text property depends on that
 * construction having succeeded. Most properties switch on the type and throw
 * InvalidOperationException for a value outside the two known groups. ApplicationInfoHelper
 * supplies the registry root that Path builds on.
 */
using System;
using System.Reflection;
using Microsoft.Win32;
using Torvodex.Common.Tools;

namespace Torvodex.Reporting.Common
{
	/// <summary>
	/// Gets information about installed application
	/// </summary>
	public class ApplicationInfo : IApplicationInfo
	{
		/// <summary>
		/// Fixed at construction; every path, registry, category, name and OEM file lookup switches
		/// on it.
		/// </summary>
		private ApplicationType type;
		/// <summary>
		/// Loaded once in the constructor and then shared by every text getter, so these getters
		/// depend on construction having succeeded.
		/// </summary>
		private OemResources oem;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <exception cref="InvalidOperationException">Thrown if application installation path could not be found.</exception>
		public ApplicationInfo(ApplicationType appType)
		{
			// The type must be stored before Path is read, because Path, RegistryRoot and the OEM
			// file-name getters all switch on it.
			this.type = appType;
			// Reads the registry now; Path is not cached, so each later read of Path queries the
			// registry again.
			string path = Path;
			// An empty result stops construction with InvalidOperationException before any
			// resources are loaded from the folder.
			if (string.IsNullOrEmpty(path))
				throw new InvalidOperationException("Installation path not set properly.");
			try
			{
				// Passes the install folder together with the default and custom OEM assembly file
				// names for this type; how the two are combined is left to OemResources.
				oem = new OemResources(path, DefaultOemAssembly, CustomOemAssembly);
			}
			catch (Exception e)
			{
				// Whatever OemResources throws is rewrapped as InvalidOperationException, with the
				// original kept as the inner exception.
				throw new InvalidOperationException("Cannot find OEM assembly file!", e);
			}
		}

		#region IApplicationInfo Members

		/// <summary>
		/// Type of the application
		/// </summary>
		public ApplicationType Type { get { return type; } }

		/// <summary>
		/// Application version.
		/// </summary>
		public Version Version { get { return Assembly.GetAssembly(typeof(ApplicationInfo)).GetName().Version; } }

		/// <summary>
		/// The current preferred Java version for the applications
		/// </summary>
		public JavaVersionDescriptor PreferredJavaVersion
		{
			get
			{
                // A fresh detector is built on every read; its label joins the product name and
                // short version with a space, e.g. a Name of X at version 5.0 gives "X 5.0".
                var reportName = Name + " " + ShortVersion;
                var jd = new JavaDetector(JavaVersion.JavaMajorVersion.Java7, 13, reportName);
                // Asks first for the default Java 7 installation and, when that yields null, falls
                // back to the detector's overall default.
                var preferred = jd.GetDefaultVersion(JavaVersion.JavaMajorVersion.Java7);
				if (preferred == null)
					preferred = jd.GetDefaultVersion();
				return preferred;
			}
		}

		/// <summary>
		/// Returns products version in short form. Eg. "5.0"
		/// </summary>
		public string ShortVersion
		{
			get	{ return string.Format("{0}.{1}", Version.Major, Version.Minor); }
		}

		/// <summary>
		/// Returns products version in long form. Eg. "5.0.200"
		/// </summary>
		public string VersionWithSR
		{
			get 
			{ 
				return string.Format("{0}.{1}.{2}", Version.Major, Version.Minor, Version.Build); 
			}
		}

		/// <summary>
		/// Returns products version in full form. Eg. "5.0.200.0"
		/// </summary>
		public string LongVersion
		{
			// Each component read calls Version again, which reads the assembly name anew every
			// time.
			get	{ return string.Format("{0}.{1}.{2}.{3}", Version.Major, Version.Minor, Version.Build, Version.Revision); }
		}

		/// <summary>
		/// Path to the products executable files
		/// </summary>
		public string Path
		{
			get
			{
        // Starts empty so that a missing key or value still yields a string instead of null.
        string result = "";

        string keyName = RegistryRoot;
				string subKey;
        
        if (type == ApplicationType.Plain ||
            type == ApplicationType.PlainConvertor ||
            type == ApplicationType.PlainReportingServices)
        {
          // The Plain root already ends in a backslash, so the short version follows it directly,
          // e.g. the root plus "5.0\axlc\general"; the folder is read from its InstallPath value.
          keyName += ShortVersion + "\\axlc\\general";
          subKey = "InstallPath";
        }
        else if (type == ApplicationType.onVision ||
				type == ApplicationType.webServices ||
				type == ApplicationType.webExpert ||
				type == ApplicationType.onVisionConvertor ||
				type == ApplicationType.onVisionSchedulerService)
        {
          // The onVision group's root has no trailing backslash, so one is added before the Path
          // subkey; the folder is read from its Application value, and no version appears in the
          // key.
          keyName += "\\Path";
          subKey = "Application";
        }
        else
        {
          // RegistryRoot has already returned null for such a type; throwing here keeps that null
          // key from being opened.
          throw new InvalidOperationException("Unknown ApplicationType");
        }

				// Opened read-only under HKEY_LOCAL_MACHINE; a missing key leaves the result empty
				// rather than throwing.
				RegistryKey key = Registry.LocalMachine.OpenSubKey(keyName);
				if (key != null)
				{
					// A missing value yields the empty default.
					result = (string)key.GetValue(subKey, "");
					key.Close();
				}

				// Guarantees a trailing separator so that callers can append names directly; an
				// empty result becomes a single backslash at this step.
				if (!result.EndsWith("\\"))
					result = result + "\\";

				if (result.Length > 0)
				{
					return result;
				}
				else
				{
					return "";
				}
			}

		}

		/// <summary>
		/// Path to the products Root directory
		/// </summary>
		public string DWRootPath
		{
			get
			{
				string result;

                // Climbs from the executable folder toward the root without normalizing: two
                // levels for Plain types, e.g. A\B\C\ gives A\B\C\..\..\, which resolves to A\.
                if (type == ApplicationType.Plain ||
                    type == ApplicationType.PlainConvertor ||
                    type == ApplicationType.PlainReportingServices)
                {
                    result = Path + @"..\..\";
                }
                else if (type == ApplicationType.onVision ||
                    type == ApplicationType.webServices ||
                    type == ApplicationType.webExpert ||
                    type == ApplicationType.onVisionConvertor ||
                    type == ApplicationType.onVisionSchedulerService)
                {
                    // One level up, e.g. A\B\ gives A\B\..\, which resolves to A\.
                    result = Path + @"..\";
                }
                else
                {
                    throw new InvalidOperationException("Unknown ApplicationType");
                }

				return result;
			}
		}

		/// <summary>
		/// Registry root node
		/// </summary>
		public string RegistryRoot
		{
			get
			{
				// Returns null for an unknown type; Path throws for such a type before the key is
				// used.
				return ApplicationInfoHelper.RegistryRoot(this.type);
			}
		}

		/// <summary>
		/// Returns companys name
		/// </summary>
		public string Company { get { return oem.GetString("COMPANY_NAME"); } }
		/// <summary>
		/// Returns companys web page
		/// </summary>
		public string CompanyWeb { get { return oem.GetString("COMPANY_WWW"); } }
		/// <summary>
		/// Returns companys email address
		/// </summary>
		public string CompanyEmail { get { return oem.GetString("COMPANY_EMAIL"); } }
		/// <summary>
		/// Returns products product category
		/// </summary>
		public string Category
		{
			get
			{
				// PlainReportingServices reuses the Plain texts and webServices reuses the
				// onVision texts; Name, LongName and Description follow the same grouping.
				switch (type)
				{
					case ApplicationType.PlainReportingServices:
					case ApplicationType.Plain:
						return oem.GetString("PLAIN_PRODUCT_CATEGORY");
					case ApplicationType.PlainConvertor:
						return oem.GetString("PLAINCONVERTOR_PRODUCT_CATEGORY");
					case ApplicationType.onVision:
					case ApplicationType.webServices:
						return oem.GetString("ONVISION_PRODUCT_CATEGORY");
					case ApplicationType.webExpert:
						return oem.GetString("WEBEXPERT_PRODUCT_CATEGORY");
					case ApplicationType.onVisionConvertor:
						return oem.GetString("ONVISIONCONVERTOR_PRODUCT_CATEGORY");
					case ApplicationType.onVisionSchedulerService:
						return oem.GetString("OVSCHEDULERSERVICE_PRODUCT_CATEGORY");
					default:
						throw new InvalidOperationException("Unknown ApplicationType");
				}
			}
		}
        
		/// <summary>
		/// Returns products name
		/// </summary>
		public string Name
		{
			get
			{
				// The result also feeds the detector label in PreferredJavaVersion.
				switch (type)
				{
					case ApplicationType.Plain:
					case ApplicationType.PlainReportingServices:
						return oem.GetString("PLAIN_PRODUCT_NAME");
					case ApplicationType.PlainConvertor:
						return oem.GetString("PLAINCONVERTOR_PRODUCT_NAME");
					case ApplicationType.onVision:
					case ApplicationType.webServices:
						return oem.GetString("ONVISION_PRODUCT_NAME");
					case ApplicationType.webExpert:
						return oem.GetString("WEBEXPERT_PRODUCT_NAME");
					case ApplicationType.onVisionConvertor:
						return oem.GetString("ONVISIONCONVERTOR_PRODUCT_NAME");
					case ApplicationType.onVisionSchedulerService:
						return oem.GetString("OVSCHEDULERSERVICE_PRODUCT_NAME");
					default:
						throw new InvalidOperationException("Unknown ApplicationType");
				}
			}
		}
		/// <summary>
		/// Returns products full name
		/// </summary>
		public string LongName
		{
			get
			{
				switch (type)
				{
					case ApplicationType.Plain:
					case ApplicationType.PlainReportingServices:
						return oem.GetString("PLAIN_PRODUCT_NAME_LONG");
					case ApplicationType.PlainConvertor:
						return oem.GetString("PLAINCONVERTOR_PRODUCT_NAME_LONG");
					case ApplicationType.onVision:
					case ApplicationType.webServices:
						return oem.GetString("ONVISION_PRODUCT_NAME_LONG");
					case ApplicationType.webExpert:
						return oem.GetString("WEBEXPERT_PRODUCT_NAME_LONG");
					case ApplicationType.onVisionConvertor:
						return oem.GetString("ONVISIONCONVERTOR_PRODUCT_NAME_LONG");
					case ApplicationType.onVisionSchedulerService:
						return oem.GetString("OVSCHEDULERSERVICE_PRODUCT_NAME_LONG");
					default:
						throw new InvalidOperationException("Unknown ApplicationType");
				}
			}
		}
		/// <summary>
		/// Returns products description
		/// </summary>
		public string Description
		{
			get
			{
				switch (type)
				{
					case ApplicationType.Plain:
					case ApplicationType.PlainReportingServices:
						return oem.GetString("PLAIN_PRODUCT_DESCRIPTION");
					case ApplicationType.PlainConvertor:
						return oem.GetString("PLAINCONVERTOR_PRODUCT_DESCRIPTION");
					case ApplicationType.onVision:
					case ApplicationType.webServices:
						return oem.GetString("ONVISION_PRODUCT_DESCRIPTION");
					case ApplicationType.onVisionConvertor:
						return oem.GetString("ONVISIONCONVERTOR_PRODUCT_DESCRIPTION");
					case ApplicationType.onVisionSchedulerService:
						return oem.GetString("OVSCHEDULERSERVICE_PRODUCT_DESCRIPTION");
					case ApplicationType.webExpert:
						return oem.GetString("WEBEXPERT_PRODUCT_DESCRIPTION");
					default:
						throw new InvalidOperationException("Unknown ApplicationType");
				}
			}
		}
		/// <summary>
		/// Returns products full copyright string
		/// </summary>
		public string Copyright { get { return oem.GetString("COPYRIGHT"); } }
		/// <summary>
		/// Returns products short copyright string
		/// </summary>
		public string ShortCopyright { get { return oem.GetString("COPYRIGHT_SHORT"); } }
		/// <summary>
		/// Returns read access to oem resources
		/// </summary>
		public OemResources OemResources { get { return oem; } }
		#endregion

		private string DefaultOemAssembly
		{
			get
			{
				// The three Plain types share one default OEM file name, and the five
				// onVision-group types share another.
				switch (type)
				{
					case ApplicationType.Plain:
					case ApplicationType.PlainConvertor:
					case ApplicationType.PlainReportingServices:
						return "Dorveren.PM.OfficePlus.OEM.dll";
					case ApplicationType.onVision:
					case ApplicationType.onVisionConvertor:
					case ApplicationType.webServices:
					case ApplicationType.webExpert:
					case ApplicationType.onVisionSchedulerService:
						return "Dorveren.PM.ApplicationStudio.OEM.dll";
				}

				// Reached only for a type outside both groups.
				throw new InvalidOperationException("Unknown ApplicationType");
			}
		}

		private string CustomOemAssembly
		{
			get
			{
				// Uses the same grouping as DefaultOemAssembly, giving the matching custom file
				// name for each group.
				switch (type)
				{
					case ApplicationType.Plain:
					case ApplicationType.PlainConvertor:
					case ApplicationType.PlainReportingServices:
						return "Dorveren.PM.OfficePlus.OEM.Custom.dll";
					case ApplicationType.onVision:
					case ApplicationType.onVisionConvertor:
					case ApplicationType.webServices:
					case ApplicationType.webExpert:
					case ApplicationType.onVisionSchedulerService:
						return "Dorveren.PM.ApplicationStudio.OEM.Custom.dll";
				}
				throw new InvalidOperationException("Unknown ApplicationType");
			}
		}

		/// <summary>
		/// Names the OEM keys as constants; the getters above pass the same strings as literals, so
		/// a renamed key must be changed in both places.
		/// </summary>
		private class OEM
		{
			public const string ID_COMPANY_NAME = "COMPANY_NAME";
			public const string ID_COMPANY_WWW = "COMPANY_WWW";
			public const string ID_COMPANY_EMAIL = "COMPANY_EMAIL";
			public const string ID_COPYRIGHT = "COPYRIGHT";
			public const string ID_COPYRIGHT_SHORT = "COPYRIGHT_SHORT";
			public const string ID_ONVISION_PRODUCT_CATEGORY = "ONVISION_PRODUCT_CATEGORY";
			public const string ID_ONVISION_PRODUCT_NAME = "ONVISION_PRODUCT_NAME";
			public const string ID_ONVISION_PRODUCT_NAME_LONG = "ONVISION_PRODUCT_NAME_LONG";
			public const string ID_ONVISION_PRODUCT_DESCRIPTION = "ONVISION_PRODUCT_DESCRIPTION";
            public const string ID_ONVISIONCONVERTOR_PRODUCT_CATEGORY = "ONVISIONCONVERTOR_PRODUCT_CATEGORY";
            public const string ID_ONVISIONCONVERTOR_PRODUCT_NAME = "ONVISIONCONVERTOR_PRODUCT_NAME";
            public const string ID_ONVISIONCONVERTOR_PRODUCT_NAME_LONG = "ONVISIONCONVERTOR_PRODUCT_NAME_LONG";
            public const string ID_ONVISIONCONVERTOR_PRODUCT_DESCRIPTION = "ONVISIONCONVERTOR_PRODUCT_DESCRIPTION";
            public const string ID_OVSCHEDULERSERVICE_PRODUCT_CATEGORY = "OVSCHEDULERSERVICE_PRODUCT_CATEGORY";
            public const string ID_OVSCHEDULERSERVICE_PRODUCT_NAME = "OVSCHEDULERSERVICE_PRODUCT_NAME";
            public const string ID_OVSCHEDULERSERVICE_PRODUCT_NAME_LONG = "OVSCHEDULERSERVICE_PRODUCT_NAME_LONG";
            public const string ID_OVSCHEDULERSERVICE_PRODUCT_DESCRIPTION = "OVSCHEDULERSERVICE_PRODUCT_DESCRIPTION";
			public const string ID_WEBEXPERT_PRODUCT_CATEGORY = "WEBEXPERT_PRODUCT_CATEGORY";
			public const string ID_WEBEXPERT_PRODUCT_NAME = "WEBEXPERT_PRODUCT_NAME";
			public const string ID_WEBEXPERT_PRODUCT_NAME_LONG = "WEBEXPERT_PRODUCT_NAME_LONG";
			public const string ID_WEBEXPERT_PRODUCT_DESCRIPTION = "WEBEXPERT_PRODUCT_DESCRIPTION";
			public const string ID_PLAIN_PRODUCT_CATEGORY = "PLAIN_PRODUCT_CATEGORY";
			public const string ID_PLAIN_PRODUCT_NAME = "PLAIN_PRODUCT_NAME";
			public const string ID_PLAIN_PRODUCT_NAME_LONG = "PLAIN_PRODUCT_NAME_LONG";
			public const string ID_PLAIN_PRODUCT_DESCRIPTION = "PLAIN_PRODUCT_DESCRIPTION";
			public const string ID_PLAINCONVERTOR_PRODUCT_CATEGORY = "PLAINCONVERTOR_PRODUCT_CATEGORY";
			public const string ID_PLAINCONVERTOR_PRODUCT_NAME = "PLAINCONVERTOR_PRODUCT_NAME";
			public const string ID_PLAINCONVERTOR_PRODUCT_NAME_LONG = "PLAINCONVERTOR_PRODUCT_NAME_LONG";
			public const string ID_PLAINCONVERTOR_PRODUCT_DESCRIPTION = "PLAINCONVERTOR_PRODUCT_DESCRIPTION";
		}
	}

    /// <summary>
    /// Helper class for <see cref="ApplicationInfo"/>
    /// </summary>
    public class ApplicationInfoHelper
    {
        /// <summary>
        /// Returns registry root path
        /// </summary>
        /// <param name="type">Application type</param>
        /// <returns></returns>
        public static string RegistryRoot(ApplicationType type)
        {
            // Stays null for any type outside the two groups, and callers receive that null
            // unchanged.
            string keyPath = null;

            switch (type)
            {
                case ApplicationType.Plain:
                case ApplicationType.PlainConvertor:
                case ApplicationType.PlainReportingServices:
                    // Ends with a separator because ApplicationInfo.Path appends the short version
                    // directly.
                    keyPath = "SOFTWARE\\TORVODEX AG\\Plain\\";
                    break;
                case ApplicationType.onVision:
                case ApplicationType.onVisionConvertor:
                case ApplicationType.webServices:
                case ApplicationType.webExpert:
                case ApplicationType.onVisionSchedulerService:
                    // Has no trailing separator; Path adds one before its subkey.
                    keyPath = "SOFTWARE\\TORVODEX AG\\OlapStudio";
                    break;
                default:
                    break;
            }

            return keyPath;
        }
    }
}
