/*
 * Stores a configuration as an XML file, named by DWCoreConfiguration.ConfigurationFileName,
 * inside the Source directory. LoadInternal creates the directory and a default file when they are
 * missing, then parses the file section by section. DoSave writes the same sections, and
 * SaveInternal retries it when it fails.
 */
using System;
using System.IO;
using System.Text;
using System.Threading;
using Torvodex.Common.Tools;
using Torvodex.Common.Tools.Xml;
using AlnoLix.LogAPI;

namespace AlnoLix.Tools.Configuration
{
	internal abstract class FileConfiguration : Configuration
	{
		private const int FileVersion = 3;

		protected FileConfiguration(DWCoreConfiguration parent, ConfigurationScope type, string name, string path)
			: base(parent, type, name, path)
		{
		}

		public override string FullSourcePath { get { return String.Concat(Source, Path.DirectorySeparatorChar, DWCoreConfiguration.ConfigurationFileName); } }

		/// <summary>
		/// True only when the file exists and can be opened for exclusive read-write access. A
		/// missing file, a lock held elsewhere or any other exception gives false.
		/// </summary>
		public override bool HasAdministrationAccess
		{
			get
			{
				try
				{
					if (File.Exists(FullSourcePath))
					{
						using (var fs = File.Open(FullSourcePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
						{
							fs.Close();
							return true;
						}
					}
				}
				catch
				{
				}

				return false;
			}
		}

		protected override void SaveInternal()
		{
			// Makes up to ten attempts, sleeping 200 ms after each failure. The tenth failure
			// rethrows its exception, so a caller waits about two seconds before seeing it.
			int retries = 10;

			while(retries > 0)
			{
				try
				{
					DoSave();
				}
				catch(Exception)
				{
					retries--;

					Thread.Sleep(200);

					if (retries == 0)
					{
						throw;
					}

					continue;
				}
				
				break;
			}
		}

		protected override void LoadInternal()
		{
			bool wasCreated = false;
			bool createDefaultOnError = false;

			try
			{
				if (!Directory.Exists(Source))
				{
					try
					{
						Directory.CreateDirectory(Source);
					}
					catch (Exception)
					{
						createDefaultOnError = true;
						throw;
					}
				}

				if (!File.Exists(FullSourcePath))
				{
					try
					{
						CreateDefaultConfiguration();
						SaveInternal();
						wasCreated = true;
					}
					catch (Exception)
					{
						createDefaultOnError = true;
						throw;
					}
				}
			}
			catch (Exception)
			{
				if (wasCreated) throw;

				if (!Environment.UserInteractive || createDefaultOnError)
				{
					CreateDefaultConfiguration();
					return;
				}
	
				throw;
			}

			// A freshly created default file is also read back here, so the loaded state comes
			// from disk.
			XmlLoader loader;
			using(var sr = new StreamReader(FullSourcePath))
			{
				loader = new XmlLoader(sr.ReadToEnd());
			}

			// Sections are read in the order DoSave writes them. The Version and Path elements
			// that DoSave writes are not read here.
			loader.ReadElement<string>("Name", value => { Name = value; });
			loader.ReadElement<string>("Description", value => { Description = value; });

			_registrations = new RepositoryRegistrations(this);
			_registrations.Load(loader);

			Log = new Log();
			Log.Load(loader);

			Links = new Links(this);
			Links.Load(loader);

			LogService = new LogService();
			LogService.Load(loader);

		}

		private void DoSave()
		{
			XmlBuilder builder = new XmlBuilder("Configuration", FileVersion);
			
			builder.AddElement("Version", FileVersion);
			builder.AddElement("Name", Name);
			builder.AddElement("Description", Description);
			builder.AddElement("Path", Source);
			
			if (_registrations != null) _registrations.Save(builder);
			if (Log != null) Log.Save(builder);
			if (Links != null) Links.Save(builder);
			if (LogService != null) LogService.Save(builder);

			// Overwrites any existing file with UTF-8 text.
			using (StreamWriter sw = new StreamWriter(FullSourcePath, false, Encoding.UTF8))
			{
				sw.Write(builder.Result);
			}
		}
	}
}
