// Stand-in for the LansaRio Security framework's property model (LansaRio.Security.Common): property
// templates, properties bound to a user or a global container, the global property store, hashing.
using System;
using System.Collections.Generic;
using System.Security.Cryptography;

namespace LansaRio.Security.Common
{
    public enum DetailLevel { Basic, Advanced, Developer }

    /// <summary>The name and detail level of a property.</summary>
    public abstract class PropertyTemplate
    {
        protected PropertyTemplate(string name) { Name = name; }
        public string Name { get; private set; }
        public DetailLevel DetailLevel { get; set; }
    }

    public class UserPropertyTemplate : PropertyTemplate
    {
        public UserPropertyTemplate(string name) : base(name) { }
    }

    public class GroupPropertyTemplate : PropertyTemplate
    {
        public GroupPropertyTemplate(string name) : base(name) { }
    }

    /// <summary>A global property; every one made is known to the global property store by its name.</summary>
    public class GlobalPropertyTemplate : PropertyTemplate
    {
        internal static readonly Dictionary<string, GlobalPropertyTemplate> Known = new Dictionary<string, GlobalPropertyTemplate>();

        public GlobalPropertyTemplate(string name) : base(name)
        {
            lock (Known) Known[name] = this;
        }
    }

    public class PropertyMetaData
    {
        public byte[] ReadPasswordHash { get; set; }
    }

    public static class Hasher
    {
        /// <summary>SHA-256 of the salt followed by the data.</summary>
        public static byte[] Hash(byte[] salt, byte[] data)
        {
            var All = new byte[salt.Length + data.Length];
            salt.CopyTo(All, 0);
            data.CopyTo(All, salt.Length);
            using (var Sha = SHA256.Create()) return Sha.ComputeHash(All);
        }
    }

    /// <summary>Property values of one holder, such as a global settings container.</summary>
    public class GlobalPropertyContainer
    {
        internal readonly Dictionary<string, string> Values = new Dictionary<string, string>();

        public GlobalPropertyContainer(SecurityId id) { Id = id; }
        public SecurityId Id { get; private set; }
    }

    /// <summary>One property's value, kept by the user or container it is bound to.</summary>
    public class Property
    {
        private readonly Dictionary<string, string> _values;

        internal Property(Dictionary<string, string> values, PropertyTemplate template)
        {
            _values = values;
            Template = template;
        }

        public Property(User user, PropertyTemplate template) : this(user.Values, template) { }
        public Property(GlobalPropertyContainer container, PropertyTemplate template) : this(container.Values, template) { }

        public PropertyTemplate Template { get; private set; }

        /// <summary>The password its reader gives.</summary>
        public string Password { get; set; }

        public string Value
        {
            get { string V; return _values.TryGetValue(Template.Name, out V) ? V : null; }
            set { _values[Template.Name] = value; }
        }
    }

    /// <summary>
    /// The security service's stored global properties: Load reads one into a property of its own,
    /// Update stores that property's value.
    /// </summary>
    public class GlobalProperties
    {
        private readonly Dictionary<string, string> _stored = new Dictionary<string, string>();
        private readonly Dictionary<string, Property> _loaded = new Dictionary<string, Property>();

        public void Load(string name)
        {
            GlobalPropertyTemplate Template;
            lock (GlobalPropertyTemplate.Known)
            {
                if (!GlobalPropertyTemplate.Known.TryGetValue(name, out Template)) { _loaded.Remove(name); return; }
            }
            var Values = new Dictionary<string, string>();
            string V;
            if (_stored.TryGetValue(name, out V)) Values[name] = V;
            _loaded[name] = new Property(Values, Template);
        }

        /// <summary>The loaded property, or null where it was not loaded or is unknown.</summary>
        public Property this[string name]
        {
            get { Property P; return _loaded.TryGetValue(name, out P) ? P : null; }
        }

        public void Update(Property prop)
        {
            _stored[prop.Template.Name] = prop.Value;
        }
    }
}
