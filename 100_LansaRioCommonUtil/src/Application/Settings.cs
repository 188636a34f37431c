/*
 * Reads typed values from the application's appSettings through one shared AppSettingsReader,
 * falling back to a caller-supplied default. Any exception during the read, such as a missing key
 * or text that cannot be converted, yields that default instead.
 */
using System;
using System.Configuration;

namespace LansaRio.Common.Util.Application
{
	/// <summary>
	/// Summary description for Settings.
	/// </summary>
	public class Settings
	{
		public Settings()
		{
		}


		// -------------------------------------------------------------------------------------
		// Statics
		// -------------------------------------------------------------------------------------

		static private AppSettingsReader _appSettingsReader = new AppSettingsReader();

        /// <summary>
        /// The cast cannot fail after a successful read, because the reader is asked for a string;
        /// a key that is absent throws inside the try and is answered with defaultValue.
        /// </summary>
        public static string GetStringConfigValue(string valueName, string defaultValue)
        {
            try
            {
                // All three getters lock the same static reader object, so concurrent reads from
                // different threads are serialized on it.
                lock(_appSettingsReader)
                    return (string) _appSettingsReader.GetValue(valueName, typeof(string));
            }
            catch (Exception )
            {
                return defaultValue;
            }
        }

        public static int GetIntConfigValue(string valueName, int defaultValue)
        {
            try
            {
                // The reader converts the stored text to int; for example, a stored value of "abc"
                // fails conversion and the catch returns defaultValue.
                lock(_appSettingsReader)
                    return (int) _appSettingsReader.GetValue(valueName, typeof(int));
            }
            catch (Exception )
            {
                return defaultValue;
            }
        }		
    
        public static bool GetBoolConfigValue(string valueName, bool defaultValue)
        {
            try
            {
                lock(_appSettingsReader)
                    return (bool) _appSettingsReader.GetValue(valueName, typeof(bool));
            }
            catch (Exception )
            {
                return defaultValue;
            }
        }						
    }
}
