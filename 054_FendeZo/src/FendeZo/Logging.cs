using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using AlnoLix.Tools.Log;

namespace FendeZo
{
	/// <summary>
	/// COM-visible logging facade; every call swallows logging exceptions so scripts are never
	/// interrupted by a logging failure.
	/// </summary>
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid( "20882056-31DA-4b61-9D24-AB22E7C22169" )]
	[Description("This class is responsible for logging entries. The output and the type of destination is defined by the current logging filter settings.")]
	public sealed class Logging
	{
		public Logging()
		{
		}
		


		/// <summary>
		/// Create an critical error entry to the protocol.
		/// </summary>
		[Description("Create an critical error entry to the protocol.")]
		[DispId( 300000 )]
		public void WriteCriticalError(string Text)
		{
			try 
			{
				LOG.WriteCriticalError( Text ); 
			}
			catch(Exception)
			{}
		}

		/// <summary>
		/// Create an error entry to the protocol.
		/// </summary>
		[Description("Create an error entry to the protocol.")]
		[DispId( 300001 )]
		public void WriteError(string Text)
		{
			try 
			{
				LOG.WriteError( Text ); 
			}
			catch(Exception)
			{}
		}

		/// <summary>
		/// Create a warning entry to the protocol.
		/// </summary>
		[Description("Create a warning entry to the protocol.")]
		[DispId( 300002 )]
		public void  WriteWarning(string Text)
		{
			try 
			{
				LOG.WriteWarning( Text ); 
			}
			catch(Exception)
			{}
		}

		/// <summary>
		/// Create a info entry to the protocol. The ID can be specified yourselve. It should be greater then 100000.
		/// </summary>
		[Description("Create a info entry to the protocol. The ID can be specified yourselve. It should be greater then 100000.")]
		[DispId( 300003 )]
		public void WriteInfo(int ID , string Text )
		{
			try 
			{
				LOG.WriteInfo( ID , Text ); 
			}
			catch(Exception)
			{}
		}

		/// <summary>
		/// Create a debug entry to the protocol. The ID can be specified yourselve. It should be greater then 100000.
		/// </summary>
		[Description("Create a debug entry to the protocol. The ID can be specified yourselve. It should be greater then 100000.")]
		[DispId( 300004 )]
		public void WriteDebug( int ID , string Text )
		{
			try 
			{
				LOG.WriteDebug( ID , Text ); 
			}
			catch(Exception)
			{}
		}

	}
}
