/*
 * Holds the connection settings of an OLAP data source driver and moves them to and from XML. The
 * constructor sets the starting values. Deserialize then reads either an "AS" element or, if there
 * is none, an older "Yukon" element, and hands each value to a callback that stores it in its
 * property. Serialize always writes the "AS" form, so settings loaded from "Yukon" are saved back
 * as "AS". CommandTimeOut comes from the base class.
 */
using System;
using System.Drawing.Design;
using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tree
{
    public class ProjectDataSourceDriverASSpecificProperties : ProjectDataSourceDriverSpecificPropertiesBase
    {

        #region Types

        public enum ProviderVersion
        {
            Automatic = 0,
            V2000 = 1,
            V2005 = 2,
            V2008 = 3
        }

        public enum UniqueNameStyleType
        {
            Default = 0,
            KeyPath = 1,
            NamePath = 2,
            Version7X = 3,
            Unknown = 255
        }

        /// <summary>
        /// The numbering has no value 1, and Unknown sits apart at 255.
        /// </summary>
        public enum ExecutionLocationType
        {
            Default = 0, 
            ClientSide = 2,
            ServerSide = 3,
            Unknown = 255
        }

        #endregion

        public ProjectDataSourceDriverASSpecificProperties()
        {
            OlapDriver = OlapDriver.ODBO;
            Version = ProviderVersion.Automatic;
            LanguageIdentifier = 1033;
            UniqueNameStyle = UniqueNameStyleType.Default;
            ExposePlaceHolderMembers = true;
            ExecutionLocation = ExecutionLocationType.Default;
        }


        public int LanguageIdentifier { get; set; }
       
        public UniqueNameStyleType UniqueNameStyle { get; set; }
       
        public bool ExposePlaceHolderMembers { get; set; }
 
        public ExecutionLocationType ExecutionLocation { get; set; }
 
        public OlapDriver OlapDriver { get; set; }
 
        
        public ProviderVersion Version { get; set; }

        public bool AcceptSelfSignedCertificate { get; set; }

        public string CertificateFingerprint { get; set; }


        /// <summary>
        /// "AS" is tried first, so "Yukon" is read only when no "AS" element can be selected.
        /// </summary>
        protected override bool Deserialize(XmlLoader loader)
        {
            if (loader.SelectElement("AS"))
            {
                loader.ReadElement("Driver", (OlapDriver value) => { this.OlapDriver = value; });
                loader.ReadElement("ProviderVersion", (ProviderVersion value) => { this.Version = value; });

                loader.ReadElement("UniqueNameStyle", (UniqueNameStyleType value) => { this.UniqueNameStyle = value; });
                loader.ReadElement("ExposePlaceHolderMembers", (bool value) => { this.ExposePlaceHolderMembers = value; });
                loader.ReadElement("ExecutionLocation", (ExecutionLocationType value) => { this.ExecutionLocation = value; });

                loader.ReadElement("LanguageIdentifier", (int value) => { this.LanguageIdentifier = value; });
                loader.ReadElement("CommandTimeOutSec", (int value) => { this.CommandTimeOut = value; });

                loader.ReadElement("AcceptSelfSignedCertificate", (bool value) => { this.AcceptSelfSignedCertificate = value; });
                loader.ReadElement("CertificateFingerprint", (string value) => { this.CertificateFingerprint = value; });

                // Each successful SelectElement is matched by an UnselectElement before the branch
                // ends.
                loader.UnselectElement();
            } 
            else if (loader.SelectElement("Yukon"))
            {
                // The "Yukon" form holds only the driver, language identifier and timeout. Every
                // other property keeps its current value, which is the constructor default on a
                // fresh instance.
                loader.ReadElement("Driver", (OlapDriver value) => { this.OlapDriver = value; });
                loader.ReadElement("LanguageIdentifier", (int value) => { this.LanguageIdentifier = value; });
                loader.ReadElement("CommandTimeOutSec", (int value) => { this.CommandTimeOut = value; });

                loader.UnselectElement();
            }
            // Returns true even when neither element is present, in which case no property is
            // changed.
            return true;
        }

        protected override void Serialize(XmlBuilder builder)
        {
            // Every value is nested inside one "AS" element, which EndElement closes at the end.
            builder.BeginElement("AS");
            builder.AddElement("Driver", this.OlapDriver);
            builder.AddElement("ProviderVersion", Version);
            builder.AddElement("UniqueNameStyle", UniqueNameStyle);
            builder.AddElement("ExposePlaceHolderMembers", ExposePlaceHolderMembers);
            builder.AddElement("ExecutionLocation", ExecutionLocation);
            builder.AddElement("LanguageIdentifier", LanguageIdentifier);
            // Read back by both the "AS" and the "Yukon" branches.
            builder.AddElement("CommandTimeOutSec", CommandTimeOut);

            builder.AddElement("AcceptSelfSignedCertificate", AcceptSelfSignedCertificate);
            // The fingerprint is written only when it is non-empty. On the next load a missing
            // element leaves the property at its default, which is null on a fresh instance.
            if (!string.IsNullOrEmpty(CertificateFingerprint)) builder.AddElement("CertificateFingerprint", CertificateFingerprint);

            builder.EndElement();
        }
    }
}
