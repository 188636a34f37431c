/*
 * Keeps the registrations of one configuration in a list and ties each to that configuration. Add
 * checks the name against existing ones and notifies the parent. Removal notifies the parent only
 * when something was actually removed. DeepCopy and Load fill the list directly, without the name
 * check or notifications. ConfigurationFactory builds registrations with no parent, which Add sets
 * later.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tools.Configuration
{
	/// <summary>
	/// The registrations of one configuration, unique by name (ignoring case).
	/// </summary>
	internal class RepositoryRegistrations : IRepositoryRegistrations
	{
		private readonly List<RepositoryRegistration> _registrations = new List<RepositoryRegistration>();

		public RepositoryRegistrations(Configuration parent)
		{
			Parent = parent;
		}

		internal Configuration Parent { get; private set; }

		public int Count { get { return _registrations.Count; } }

		public IRepositoryRegistration this[string name]
		{
			get { return _registrations.FirstOrDefault(r => string.Compare(r.Name, name, true) == 0); }
		}

		public void Add(IRepositoryRegistration registration)
		{
			// An explicit cast, so any other IRepositoryRegistration implementation throws
			// InvalidCastException. Adding "SALES" when "Sales" exists throws.
			var reg = (RepositoryRegistration)registration;
			if (this[reg.Name] != null) throw new CommonObjectStoreAlreadyExistException(reg.Name);
			// By the time OnAddRegistration runs, the registration already points at Parent and is
			// in the list.
			reg.Configuration = Parent;
			_registrations.Add(reg);
			Parent.OnAddRegistration(reg);
		}

		public void Remove(string name)
		{
			var reg = this[name] as RepositoryRegistration;
			// An unknown name does nothing.
			if (reg != null) Remove(reg);
		}

		internal void Remove(RepositoryRegistration registration)
		{
			if (_registrations.Remove(registration))
				Parent.OnRemoveRegistration(registration);
		}

		public IEnumerator<IRepositoryRegistration> GetEnumerator()
		{
			return _registrations.Cast<IRepositoryRegistration>().GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		internal RepositoryRegistrations DeepCopy(Configuration parent)
		{
			var copy = new RepositoryRegistrations(parent);
			foreach (RepositoryRegistration reg in _registrations)
			{
				RepositoryRegistration regCopy = reg.DeepCopy();
				// Each copy points at the new parent, not the one it was copied from.
				regCopy.Configuration = parent;
				copy._registrations.Add(regCopy);
			}
			return copy;
		}

		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("CommonObjectStores");
			foreach (RepositoryRegistration reg in _registrations)
				reg.Save(builder, false, true);
			builder.EndElement();
		}

		internal void Load(XmlLoader loader)
		{
			if (!loader.SelectElement("CommonObjectStores")) return;
			loader.ForEachChildElement(() =>
			{
				var reg = new RepositoryRegistration(Parent);
				reg.Load(loader);
				_registrations.Add(reg);
			});
			loader.UnselectElement();
		}
	}

	/// <summary>
	/// Creates registrations and their databases for the administration screens.
	/// </summary>
	public static class ConfigurationFactory
	{
		public static IRepositoryDatabase CreateDatabase(string name, DatabaseProviderType type)
		{
			return new Database { Name = name, Type = type };
		}

		public static IRepositoryRegistration CreateRegistration(string name, IRepositoryDatabase database)
		{
			// No parent yet; Add sets Configuration when the registration joins a collection.
			var reg = new RepositoryRegistration(null, name, database);
			reg.InitDefaults();
			return reg;
		}
	}
}
