/*
 * Holds an object's extended properties in the base DictionaryBase, keyed by name. GetMembers
 * reads the first row of SelectExtendedProperties and turns each column into a Property. Update
 * writes back only the properties flagged Changed. Init must set a parent before any read or
 * write, since both take the object type and the upper-cased id from it.
 */
using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// The extended properties (name and value) of an object.
	/// </summary>
	public sealed class Properties : DictionaryBase
	{
		/// <summary>
		/// Unwraps each DictionaryEntry to its Property value.
		/// </summary>
		public class PropertiesEnumerator
		{
			private IEnumerator baseEnumerator;

			public PropertiesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public Property Current
			{
				get { return (Property)((DictionaryEntry)baseEnumerator.Current).Value; }
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// DictionaryBase implements IDictionary explicitly, so this self-reference is what gives
		/// access to Add and Values.
		/// </summary>
		private IDictionary m_diction = null;
		private Root m_Root = null;
		private DataObjectBase m_Parent = null;

		internal Properties(Root root)
		{
			m_diction = this;
			m_Root = root;
		}

		internal Root Root() { return m_Root; }

		internal DataObjectBase Parent() { return m_Parent; }

		/// <summary>Init the collection with the properties of the parent object.</summary>
		public void Init(DataObjectBase Parent)
		{
			// A null argument keeps the earlier parent. Members load only while the collection is
			// empty, so a repeated Init does not read again.
			if (Parent != null)
				m_Parent = Parent;
			if (Count == 0)
				GetMembers();
		}

		/// <summary>Reads the properties anew.</summary>
		public void Refresh()
		{
			// The clear must come first, because Add throws on a name that is already present.
			base.Clear();
			GetMembers();
		}

		private void GetMembers()
		{
			DataTable dt = m_Root.Data.SelectExtendedProperties(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
			// Only row 0 is used, and each column becomes one property. For example, columns
			// Author and Note become two properties with those names. A null table or a table with
			// no rows leaves the collection empty.
			if (dt != null && dt.Rows.Count > 0)
			{
				for (int ii = 0; ii < dt.Columns.Count; ii++)
					m_diction.Add(dt.Columns[ii].ColumnName, new Property(this, dt.Columns[ii].ColumnName, dt.Rows[0][ii].ToString()));
			}
		}

		/// <summary>Writes the changed properties.</summary>
		internal void Update()
		{
			foreach (Property p in m_diction.Values)
			{
				// Makes one UpdateProperty call per changed property, and unchanged ones cost
				// nothing.
				if (p.Changed)
					m_Root.Data.UpdateProperty(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper(), p.PropertyName, p.Value);
			}
		}

		/// <summary>Returns a property by position, or null.</summary>
		public Property Item(int Index)
		{
			// Positions follow the hashtable's enumeration order, not the order of the columns. A
			// negative index or one past the end returns null.
			int i = -1;
			PropertiesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				i++;
				if (i == Index)
					return enumerator.Current;
			}
			return null;
		}

		/// <summary>Returns a property by name (case-insensitive), or null.</summary>
		[System.Runtime.CompilerServices.IndexerName("PropertyByName")]
		public Property this[string PropertyName]
		{
			get
			{
				if (PropertyName == null)
					return null;
				PropertiesEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
					// Compares the upper-cased names, so "note" finds "Note". This is a linear
					// scan, because the dictionary's own key lookup would match only the exact
					// case.
					if (enumerator.Current.PropertyName.ToUpper().Equals(PropertyName.ToUpper()))
						return enumerator.Current;
				}
				return null;
			}
		}

		private new PropertiesEnumerator GetEnumerator()
		{
			return new PropertiesEnumerator(base.GetEnumerator());
		}
	}
}
