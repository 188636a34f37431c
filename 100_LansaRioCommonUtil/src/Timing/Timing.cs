using System;
using System.Runtime.InteropServices;

using LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util.Timing
{
	/// <summary>
	/// This class allow profiling of the application.
	/// </summary>
	public class Timing
	{
		/// <summary>
		/// Cached result of the native check; it is only meaningful once s_initialise is true.
		/// </summary>
		private static bool s_enabled = false;
		private static bool s_initialise = false;
	
		private static readonly ISSLog log = new SSLog(typeof(Timing));

		/// <summary>
		/// With profiling enabled, the thread that first touches this class is labelled "&lt;no
		/// name&gt;" until SetThreadName is called again.
		/// </summary>
		static Timing()
		{
			SetThreadName( "<no name>" );
		}

		/// <summary>
		/// Starts timing a block of code. StopTiming must be called after this.
		/// This function can be nested to report on blocks of code within other
		/// blocks.
		/// </summary>
		/// <param name="name">the name displayed in the report</param>
		/// <remarks>
		/// Timing must be enabled by setting the environment variable
		/// SS_PROFILING=1 for results to be reported.
		/// </remarks>
		public static void StartTiming( string name )
		{
			if ( IsEnabled() )
			{
				StartTimingInternal( name );
			}
		}
		
		/// <summary>
		/// Stops timing a block of code. 
		/// </summary>
		/// <param name="name">the name displayed in the report</param>
		public static void StopTiming( string name )
		{
			if ( IsEnabled() )
			{
				StopTimingInternal( name );
			}
		}
		
		/// <summary>
		/// Sets the thread name displayed in timing reports. Only necessary if
		/// threads are used in a multi-threaded application.
		/// </summary>
		/// <param name="name">the name of the thread</param>
		public static void SetThreadName( string name )
		{
			if ( IsEnabled() )
			{
				SetThreadNameInternal( name );
			}
		}
		
		/// <summary>
		/// These entry points are only called after IsEnabled returns true, so the native library
		/// is needed only when profiling is wanted.
		/// </summary>
		[DllImport ("SunSpot.dll", EntryPoint="StartTiming")]
		public static extern void StartTimingInternal ([MarshalAs (UnmanagedType.LPStr)] string name);
		[DllImport ("SunSpot.dll", EntryPoint="StopTiming")]
		public static extern void StopTimingInternal ([MarshalAs (UnmanagedType.LPStr)] string name);
		[DllImport ("SunSpot.dll", EntryPoint="SetThreadName")]
		public static extern void SetThreadNameInternal ([MarshalAs (UnmanagedType.LPStr)] string threadName);
		[DllImport ("SunSpot.dll", EntryPoint="IsEnabled")]
		public static extern bool IsEnabledInternal ();
	

		/// <summary>
		/// Tests to see if profiling is enabled
		/// </summary>
		/// <returns>true if profiling is enabled</returns>
		/// <remarks>
		/// Timing must be enabled by setting the environment variable
		/// SS_PROFILING=1 for results to be reported. This environment
		/// variable is evaluated when the first call to
		/// StartTiming, StopTiming or SetThreadName is called.
		/// </remarks>
		public static bool IsEnabled()
		{
			// The check runs once per process; the flag is set before the native call, so a
			// failure is not retried and timing stays off. There is no locking, so two threads may
			// both run the check on first use.
			if ( !s_initialise )
			{
				s_initialise = true;
				try
				{
					// A missing native library or entry point throws here and is treated as
					// profiling disabled.
					s_enabled = IsEnabledInternal ();
				}
				catch(Exception)
				{
					log.Info("SunSpot Timing Disabled.");
					s_enabled = false;
				}
			}
			return s_enabled;
		}
	}
}
