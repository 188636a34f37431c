using System;
using System.Linq;
using Torvodex.Common.Tools.Extenders;
using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tools.Configuration
{
    /// <summary>
    /// Een verwijzing naar een <seealso cref="Configuration"/>
    /// </summary>
    /// <remarks>Bij het laden van een <seealso cref="Configuration"/> kan die op 2 manieren gevonden worden:
    /// 1. In dezelfde directory als de oorsponkelijke configuratie
    /// 2. Als het path absoluut is, in dat pad.</remarks>
    public class Link
    {
        private String _name;
        private String _source;
        private ConfigurationScope? _scope;
        private IRepositoryConfiguration _configuration;

        internal Link(Links parent)
        {
            this.Parent = parent;
        }

        internal Link(Links parent, String name, String description, ConfigurationScope? scope, String source)
        {
            this.Parent = parent;
            _name = name;
            this.Description = description;
            _scope = scope;
            _source = source;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="name">Een naam van de referentie naar een andere <seealso cref="Configuration"/></param>
        /// <param name="description">Een omschrijving van de referentie naar een andere <seealso cref="Configuration"/></param>
        /// <param name="configuration">De <seealso cref="Configuration"/> waar naar gelinkt moet worden</param>
        public Link(String name, String description, IRepositoryConfiguration configuration)
        {
            this.Name = name;
            this.Description = description;
            this.Configuration = configuration;
        }

        public String Name {
            get { return _name; }
            set
            {
                if (value.IsNullOrEmptyAfterTrim())
                {
                    throw new DWCoreToolsConfigurationInvalidNameException();
                }
                _name = value;
            }
        }

        public String Description { get; set; }

        /// <summary>
        /// De <seealso cref="Configuration"/> waar naar gelinkt wordt.
        /// </summary>
        /// <remarks>Dit kan zowel een absolute als een relatieve referentie zijn.</remarks>
        public IRepositoryConfiguration Configuration {
            get { return _configuration ?? (_configuration = FindConfiguration()); }
            private set {
                if (value == null)
                {
                    throw new ValueIsNullOrEmptyException();
                }
                _configuration = value;
                _scope = _configuration.Type;
                _source = _configuration.Source;
            }
        }

        internal Links Parent { get; set; }

        internal Link DeepCopy()
        {
            return new Link(this.Parent, _name, this.Description, _scope, _source);
        }

        internal void Save(XmlBuilder builder)
        {
            builder.BeginElement("Link");
            builder.AddElement<String>("Name", _name);
            builder.AddElement<String>("Description", this.Description);
            builder.AddElement<String>("Path", _source);
            if (_scope == null) {
                _scope = this.Configuration != null ? _configuration.Type : ConfigurationScope.Global;
            }
            builder.AddElement("Type", _scope.Value);
            builder.EndElement();
        }

        internal void Load(XmlLoader loader, Links parent)
        {
            if (loader.CustomVersion <= 2) _name = "Link" + (parent.Count + 1);
            else loader.ReadElement<String>("Name", out _name);
            loader.ReadElement<String>("Description", value => Description = value);
            loader.ReadElement<String>("Path", out _source);
            _scope = null;
            if (loader.CustomVersion >= 3)
            {
                ConfigurationScope type;
                loader.ReadElement<ConfigurationScope>("Type", out type);
                _scope = type;
            }
        }

        private Configuration FindConfiguration() {
          Configuration configuration = null;
          if (_scope == null) {
            // if the scope is null, the link was just created and we want to find the right Configuration
            configuration = Parent.Parent.Parent.Configurations.FirstOrDefault(c => String.Compare(c.Source, _source, true) == 0) as Configuration;
            _scope = configuration != null ? configuration.Type : ConfigurationScope.Global;
          } else {
            configuration = Parent.Parent.Parent.Configurations.Where(c => c.Type == _scope).FirstOrDefault(c => String.Compare(c.Source, _source, true) == 0) as Configuration;
          }
          if (configuration == null) {
            configuration = Parent.Parent.Parent.LoadConfiguration(_scope.Value, _source) as Configuration;
          }
          return configuration;
        }
    }
}
