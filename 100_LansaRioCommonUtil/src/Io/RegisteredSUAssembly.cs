using System;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// Holds details about Ralbetec assemblies which are loaded at run time.
	/// </summary>
	public class RegisteredSUAssembly
	{
		/// <summary>
		/// Must specify all of these.
		/// </summary>
		/// <param name="name">Assembly name, not pathname (e.g. "VELVEVIO.Common.Util" not "VELVEVIO.Common.Util.dll").</param>
		/// <param name="fullName">Assembly fullname.</param>
		/// <param name="componentId">Component ID in ASL.</param>
		/// <param name="componentContext">Component context in ASL, "USER" or "SYS".</param>
		/// <param name="sourceDirPath">Source directory path in ASL, e.g. "Bin/1300/Source" etc...</param>
		/// <exception cref="ArgumentException">if any asg is empty or null</exception>
		public RegisteredSUAssembly(
			string name,
			string fullName,
			string componentId,
			string componentContext,
			string sourceDirPath)
		{
			// The checks run in parameter order, so the exception names the first empty or null
			// argument.
			EmptyStringArgumentException.Check("name", name);
			EmptyStringArgumentException.Check("fullName", fullName);
			EmptyStringArgumentException.Check("componentId", componentId);
			EmptyStringArgumentException.Check("componentContext", componentContext);
			EmptyStringArgumentException.Check("sourceDirPath", sourceDirPath);

			_name = name;
			_fullName = fullName;
			_componentId = componentId;
			_componentContext = componentContext;
			_sourceDirPath = sourceDirPath;
		}


        /// <summary>
		/// Create an instance that includes the file path of the assembly on disk.
		/// </summary>
		/// <remarks>
		/// Use this contructor if you require the ability to check the checksum of the specified assembly file.
		/// </remarks>
		/// <param name="name">Assembly name, not pathname (e.g. "VELVEVIO.Common.Util" not "VELVEVIO.Common.Util.dll").</param>
		/// <param name="fullName">Assembly fullname (typically the file Pathname).</param>
		/// <param name="componentId">Component ID in ASL.</param>
		/// <param name="componentContext">Component context in ASL, "USER" or "SYS".</param>
		/// <param name="sourceDirPath">Source directory path in ASL (i.e. e.g. "Bin/1300/Source" etc...).</param>
		/// <param name="assemblyFilePath">Path (including the filename) of the assembly on disk.</param>
		/// <exception cref="ArgumentException">if any asg is empty or null</exception>
		public RegisteredSUAssembly(
			string name,
			string fullName,
			string componentId,
			string componentContext,
			string sourceDirPath,
			string assemblyFilePath) : this(name, fullName, componentId, componentContext, sourceDirPath)
		{
			// Unlike the other arguments, this one is not checked and may be null or empty.
			_assemblyFilePath = assemblyFilePath;
		}

		private string _name;
		private string _fullName;
		private string _componentId;
		private string _componentContext;
		private string _sourceDirPath;
		private string _assemblyFilePath;
		/// <summary>
		/// Stays null until the Version setter is called.
		/// </summary>
		private string _version;

		/// <summary>
		/// Get the name of this assembly.
		/// </summary>
		public string Name
		{
			get { return _name; }
		}

		/// <summary>
		/// Get the full name of this assembly.
		/// </summary>
		public string FullName
		{
			get { return _fullName; }
		}

		/// <summary>
		/// Get the Component ID of this assembly in ASL.
		/// </summary>
		public string ComponentId
		{
			get { return _componentId; }
		}

		/// <summary>
		/// Get the Component Context of this assembly in ASL.
		/// </summary>
		public string ComponentContext
		{
			get { return _componentContext; }
		}

		/// <summary>
		/// Get the source code directory path of this assembly.
		/// </summary>
		public string SourceCodeDirPath
		{
			get { return _sourceDirPath; }
		}

		/// <summary>
		/// Get the assembly ndll file path.
		/// </summary>
		public string AssemblyFilePath
		{
			get { return _assemblyFilePath; }
			set { _assemblyFilePath = value; }
		}

		public string Version
		{
			get { return _version; }
			set { _version = value; }
		}

		/// <summary>
		/// To string method.
		/// </summary>
		/// <returns>To string method.</returns>
		public override string ToString()
		{
			// A null field appends nothing, so it shows as empty brackets.
			System.Text.StringBuilder sb = new System.Text.StringBuilder("name [").Append(_name);
			sb.Append("] path [").Append(_fullName);
			sb.Append("] component ID [").Append(_componentId);
			sb.Append("] component context [").Append(_componentContext);
			sb.Append("] source code path [").Append(_sourceDirPath);
			sb.Append("] assembly file path [").Append(_assemblyFilePath);
			sb.Append("] version [").Append(_version);
			
			return sb.ToString();
		}

		/// <summary>
		/// Equals method.
		/// </summary>
		/// <param name="obj">The object you want to compare</param>
		/// <returns>Returns true if instance fields in both objects are equal; false otherwise.</returns>
		public override bool Equals(object obj)
		{
			// No == operator is defined here, so this is a reference check that short-cuts
			// comparing an instance with itself.
			if (this == obj)
			{
				return true;
			}
			
			if (obj == null)
			{
				return false;
			}

			// Comparing exact runtime type names means a subclass instance never equals a base
			// instance, which keeps Equals symmetric.
			if (!obj.GetType().FullName.Equals(this.GetType().FullName))
			{
				return false;
			}

			RegisteredSUAssembly rhs = (RegisteredSUAssembly)obj;

			if (!EqualsHelper.Equals(_name, rhs._name))
			{
				return false;
			}

			if (!EqualsHelper.Equals(_fullName, rhs._fullName))
			{
				return false;
			}

			if (!EqualsHelper.Equals(_componentId, rhs._componentId))
			{
				return false;
			}

			if (!EqualsHelper.Equals(_componentContext, rhs._componentContext))
			{
				return false;
			}

			if (!EqualsHelper.Equals(_sourceDirPath, rhs._sourceDirPath))
			{
				return false;
			}

			// AssemblyFilePath and Version are settable and unchecked, so two instances built from
			// the same five arguments differ once either is set differently.
			if (!EqualsHelper.Equals(_assemblyFilePath, rhs._assemblyFilePath))
			{
				return false;
			}

			if (!EqualsHelper.Equals(_version, rhs._version))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// The hash covers every field Equals compares except _assemblyFilePath, so equal instances
		/// still hash alike. A field added here must also be compared in Equals.
		/// </summary>
		public override int GetHashCode()
		{
			int result = 29;

			EqualsHelper.HashCode(_name, ref result);
			EqualsHelper.HashCode(_fullName, ref result);
			EqualsHelper.HashCode(_componentId, ref result);
			EqualsHelper.HashCode(_componentContext, ref result);
			EqualsHelper.HashCode(_sourceDirPath, ref result);
			// Version has a public setter, so changing it on an instance held as a hash key
			// changes its hash and strands it in its bucket.
			EqualsHelper.HashCode(_version, ref result);

			return result;
		}
	}
}
