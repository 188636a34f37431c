/*
 * Both tests are marked Explicit, so NUnit runs them only when they are picked by hand. They read
 * assemblies from fixed absolute paths.
 */
using System.Reflection;
using NUnit.Framework;

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// Summary description for AssemblyHelper_Test.
	/// </summary>
	[TestFixture]
	public class AssemblyHelper_Test
	{
		[Test,Explicit("Not a unit test!")]
		public void GetSUDefindAttributes()
		{			
			string assemblyPath = @"P:\evo\dev\lib\apps\lib\TranslationConduit.exe";			
			// ReflectionOnlyLoadFrom loads the file so its metadata and attributes can be
			// inspected without running its code.
			System.Reflection.Assembly assemblyToTest= System.Reflection.Assembly.ReflectionOnlyLoadFrom(assemblyPath);
			RegisteredSUAssembly reg=LansaRio.Common.Util.Io.AssemblyHelper.GetSUDefindComponent(assemblyToTest);			
			Assert.IsNotNull(reg);
		}
		
		[Test,Explicit("Not a unit test!")]
		public void FindSUAssemblies()
		{
			System.Collections.IList suAssemblyNames = LansaRio.Common.Util.Io.AssemblyHelper.FindSUAssemblies(@"P:\Pevo\dev\lib\apps\lib", false);
			Assert.IsTrue(suAssemblyNames.Count > 0);
		}
	}
}
