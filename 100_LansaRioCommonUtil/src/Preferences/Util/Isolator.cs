using System;
using System.Collections;
using System.Diagnostics;
using System.Reflection;
using System.Text;
using System.Security.Policy;

namespace LansaRio.Common.Util.Preferences.Util
{
	/// <summary>
	///	This class supplies methods to produce hashes for assemblies and
	///	appdomains
	/// </summary>
	public class Isolator
	{
		/// <summary>
		///	Gets the assembly hash
		/// </summary>
		/// <param name="assembly">the assembly to find an identity for</param>
		/// <returns>a converted hash of the sotrename/publicname combination</returns>
		public static string GetAssemblyIdentity(Assembly assembly)
		{
			// Hash strong name, if present

			string strongname = null;
			
			// The first Publisher or StrongName found wins. A Url only holds while neither is
			// found, and a later Url replaces an earlier one.
			IEnumerator evidence = assembly.Evidence.GetEnumerator();

			while (evidence.MoveNext() )
			{
				object current = evidence.Current;
				
				if (current is Publisher)
				{
					Publisher publisher = (Publisher) current;
					System.Security.Cryptography.X509Certificates.X509Certificate cert = publisher.Certificate;

					strongname = "Publisher." + Base32.ToBase32String(cert.GetCertHash());
					break;
				}
				else if (current is StrongName)
				{
					StrongName asmEvidence = (StrongName) current;
					
					StringBuilder builder = new StringBuilder(asmEvidence.Name);
					
					// Only the major version is hashed, so 2.0 and 2.5 of the same signed assembly
					// give the same identity.
					builder.Append(asmEvidence.PublicKey.ToString());
					builder.Append(asmEvidence.Version.Major);

					strongname = "StrongName." + Base32.GetBase32Hash(builder.ToString());

					break;
				}
				else if (current is Url)
				{
					Url asmURL = (Url) current;
					strongname = "Url." + Base32.GetBase32Hash(asmURL.Value);
				}
			}

			if (strongname == null)
			{
			    // This fallback has no "Url." style prefix, so its value is not marked with where
			    // it came from.
			    strongname = Base32.GetBase32Hash(assembly.EscapedCodeBase);
			}
			return strongname;
		}

		
		/// <summary>
		/// Returns the easily identifiable name of the assembly that called us indirectly.
		/// </summary>
		/// <returns>the nearest calling assembly</returns>
		public static Assembly GetNearestCallingAssembly()
		{
			Assembly current = Assembly.GetExecutingAssembly();
			Assembly candidate = current;
			
			StackTrace stackTrace = new StackTrace();
			
			int fcount = stackTrace.FrameCount;
			
			// The walk starts at frame 0, this method itself, and returns the first frame from
			// another assembly. If every frame is from this assembly, the executing assembly is
			// returned.
			for (int frame = 0; frame < fcount; frame++)
			{
				StackFrame frm = stackTrace.GetFrame(frame);
				MethodBase meth = frm.GetMethod();
				Assembly called = meth.ReflectedType.Assembly;
				
				if ( !(called.FullName.Equals(current.FullName)))
				{
					candidate = called;
					break;
				}
			}
			return candidate;
		}

		/// <summary>
		/// Gets the application domain id
		/// </summary>
		/// <param name="appDomain">the application domain</param>
		/// <returns>the application domain id</returns>
		public static string GetDomainIdentity(AppDomain appDomain)
		{
			IEnumerator evidence = appDomain.Evidence.GetEnumerator();

			string identity = null;

			// No break, so the last Url in the evidence decides the identity.
			while (evidence.MoveNext() )
			{
				object current = evidence.Current;
				
				if (current is Url)
				{
					Url domainUrl = (Url) current;
					identity = "Url." + Base32.GetBase32Hash(domainUrl.Value);
				}
			}
			if (identity == null)
			{
				identity = Base32.GetBase32Hash(appDomain.ToString());
			}
			return identity;
		}

		public static string GetAppName(AppDomain appDomain)
		{
			return appDomain.FriendlyName;
		}

		/// <summary>
		///  Gets the assembly name
		/// </summary>
		/// <returns>the name of the assembly</returns>
		public static string GetAssemblyName()
		{
			Assembly assembly = GetNearestCallingAssembly();

			string name = assembly.FullName;
			
			// FullName looks like "Name, Version=..., Culture=...", so the text before the first
			// comma is the simple name.
			int index = name.IndexOf(',');
			
			if (index >= 0)
			{
				name = name.Substring(0, index);
			}
		
			return name;
		}
	}
}
