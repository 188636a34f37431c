using System;
using System.Collections.Generic;
using System.Diagnostics;
using AlnoLix.ObjectModel;

namespace Torvodex.Reporting.Common
{
	/// <summary>The kind of installed application an object model runs in.</summary>
	public enum ApplicationType
	{
		Plain,
		PlainConvertor,
		PlainReportingServices,
		onVision,
		onVisionConvertor,
		onVisionSchedulerService,
		webServices,
		webExpert,
		RunTime,
		Server,
		SingleOlapConnection
	}

	/// <summary>Kind of object a <see cref="ContextObjectID"/> names.</summary>
	public enum ContextObjectType
	{
		None,
		String,
		Variable,
		DatabaseAlias,
		List,
		Hierarchy,
		Report,
		PointOfView,
		ReportVariable,
		ReportList,
		ListView,
		HyperBlock,
		Folder,
		Cube,
		Global,
		GlobalList,
		Local
	}

	/// <summary>An object that formulas, lists and variables are evaluated in.</summary>
	public interface IContextObject
	{
		ContextObjectID ID { get; }
		ContextObjectType Type { get; }
		/// <summary>The name the object is shown with in formulas.</summary>
		string ContextName { get; }
		/// <summary>The object model object (variable, list, report …) behind the context object.</summary>
		object InnerObject { get; }
	}

	/// <summary>The context objects a subsystem holds, found by their id.</summary>
	public interface IContextObjects
	{
		IContextObject Find ( ContextObjectID id );
		IContextObject Find ( ContextObjectID id, IContextObject context );
	}

	/// <summary>A property of a context object that formulas read (e.g. "Text").</summary>
	public interface IContextObjectProperty
	{
		string Name { get; }
		IContextObject Parent { get; }
	}

	public interface IContextObjectProperties : IEnumerable< IContextObjectProperty >
	{
		int Count { get; }
		IContextObjectProperty this[ int index ] { get; }
		IContextObjectProperty this[ string name ] { get; }
	}

	public class ContextObjectProperty : IContextObjectProperty
	{
		private readonly IContextObject parent;
		private readonly string name;

		public ContextObjectProperty ( IContextObject parent, string name )
		{
			this.parent = parent;
			this.name = name;
		}

		public string Name { get { return name; } }
		public IContextObject Parent { get { return parent; } }
	}

	/// <summary>The namespace a kind of context object is named in within formulas.</summary>
	public sealed class ContextObjectNamespace
	{
		private readonly ContextObjectType type;

		internal ContextObjectNamespace ( ContextObjectType type )
		{
			this.type = type;
		}

		public string Name { get { return type.ToString (); } }
		public string FullName { get { return type.ToString (); } }
	}

	public static class ContextObjectNamespaces
	{
		public static ContextObjectNamespace GetNamespace ( ContextObjectType type )
		{
			return new ContextObjectNamespace ( type );
		}
	}

	/// <summary>Kind of a <see cref="StringID"/>.</summary>
	public enum StringIDType
	{
		Name,
		UName
	}

	public interface IApplicationInfo
	{
		ApplicationType Type { get; }
		Version Version { get; }
		string ShortVersion { get; }
		string LongVersion { get; }
		string Path { get; }
		string RegistryRoot { get; }
	}

	public interface IMessageStack
	{
		void Add ( Exception e );
		void Add ( string text );
		bool LogMessages { get; set; }
		void Flush ();
	}

	public interface IFormulaEvaluator
	{
		string Calculate ( string formula, IContextObject context );
		List< string > Calculate ( List< string > formulas, IContextObject context );
		void PrepareSelections ( IContextObject context, Dictionary< string, string > objectSelections );
		object FixVariablesInList ( object list, IContextObject context );
	}

	/// <summary>Area of the object model an application-log entry comes from.</summary>
	public enum LogId
	{
		ApplicationMessage,
		DWCoreModel,
		OlapSubSystem
	}

	public enum LogLevel
	{
		None,
		Error,
		Warning,
		Information,
		Debug
	}

	/// <summary>
	/// The application log of an object model: entries go to the trace listeners of the process.
	/// </summary>
	/// <summary>The application log as the object model's libraries write to it.</summary>
	public interface IApplicationLog
	{
		void Write ( LogLevel level, LogId id, string text );
		void Write ( LogId id, Exception e );
		void Error ( LogId id, string format, params object[] args );
		void Warning ( LogId id, string format, params object[] args );
		void Debug ( LogId id, string format, params object[] args );
	}

	public class ApplicationLog : IApplicationLog
	{
		public LogLevel Level { get; set; }

		public ApplicationLog ()
		{
			Level = LogLevel.Warning;
		}

		public void Write ( LogLevel level, LogId id, string text )
		{
			if ( level == LogLevel.None || level > Level ) return;
			Trace.WriteLine ( string.Format ( "{0} {1}: {2}", level, id, text ) );
		}

		public void Write ( LogId id, Exception e )
		{
			Write ( LogLevel.Error, id, e.ToString () );
		}

		public void Error ( LogId id, string format, params object[] args )
		{
			Write ( LogLevel.Error, id, string.Format ( format, args ) );
		}

		public void Warning ( LogId id, string format, params object[] args )
		{
			Write ( LogLevel.Warning, id, string.Format ( format, args ) );
		}

		public void Debug ( LogId id, string format, params object[] args )
		{
			Write ( LogLevel.Debug, id, string.Format ( format, args ) );
		}

		public void Flush ()
		{
			Trace.Flush ();
		}
	}

	/// <summary>Root of the reporting object model: application, log, messages and formula evaluation.</summary>
	public interface IObjectModelRoot
	{
		IApplicationInfo ApplicationInfo { get; }
		ApplicationLog ApplicationLog { get; }
		IMessageStack MessageStack { get; }
		IFormulaEvaluator FormulaEvaluator { get; }
		IVersionService VersionService { get; }
	}

	public class ObjectModelRoot : IObjectModelRoot
	{
		private readonly IApplicationInfo applicationInfo;
		private readonly ApplicationLog applicationLog = new ApplicationLog ();
		private readonly MessageStack messageStack;
		private readonly IVersionService versionService;

		public ObjectModelRoot ( IApplicationInfo applicationInfo, IVersionService versionService )
		{
			this.applicationInfo = applicationInfo;
			this.versionService = versionService;
			messageStack = new MessageStack ( this );
			FormulaEvaluator = new DefaultFormulaEvaluator ();
		}

		public IApplicationInfo ApplicationInfo { get { return applicationInfo; } }
		public ApplicationLog ApplicationLog { get { return applicationLog; } }
		public IMessageStack MessageStack { get { return messageStack; } }
		public IFormulaEvaluator FormulaEvaluator { get; set; }
		public IVersionService VersionService { get { return versionService; } }
	}

	/// <summary>Exception of the reporting object model, tied to the root it happened in.</summary>
	public class ReportingException : Exception
	{
		private readonly IObjectModelRoot root;

		public ReportingException ( IObjectModelRoot root, string description )
			: base ( description )
		{
			this.root = root;
		}

		public ReportingException ( IObjectModelRoot root, Exception inner, string format, params object[] args )
			: base ( string.Format ( format, args ), inner )
		{
			this.root = root;
		}

		public IObjectModelRoot Root { get { return root; } }
	}

	public interface IExceptionFactory
	{
		ReportingException CreateException ( string description, IObjectModelRoot root );
	}

	public interface IReportingExceptionBuilder
	{
		void Throw ( string description );
		void Throw ( string description, Exception e );
		Exception Create ( string description );
		Exception Create ( string description, Exception e );
	}
}

namespace Torvodex.Reporting.Common
{
	/// <summary>The application's connection to the repository server, under the object model root.</summary>
	public interface IApplicationConnection
	{
		IObjectModelRoot Parent { get; }
		/// <summary>The repository connection the application logged in with.</summary>
		ICOSConnection Connection { get; }
		/// <summary>The project the application works in.</summary>
		IProject Project { get; }
		/// <summary>Logs the connection out; false where the logout failed.</summary>
		bool LogOut ();
	}
}
