using System;
using System.Xml;

namespace Torvodex.Reporting.OlapObjectModel
{
    /// <summary>Whom the dimension-member cache is kept for (the repository's cache types).</summary>
    public enum CacheMode
    {
        Unknown,
        All,
        Group,
        Role,
        User
    }

    /// <summary>Settings of a cube as stored or as in effect.</summary>
    public interface IPureCubeSettings
    {
        bool Accessible { get; set; }
        XmlDocument DefaultView { get; set; }
        bool UseValueCache { get; set; }
        bool UseAttributeCache { get; set; }
        CacheMode DimensionCacheMode { get; set; }
        string RefreshMode { get; set; }
    }

    /// <summary>Settings of a dimension (of a cube) as stored or as in effect.</summary>
    public interface IPureDimensionSettings
    {
        bool Accessible { get; set; }
        bool UseAttributeCache { get; set; }
        CacheMode DimensionCacheMode { get; set; }
        string RefreshMode { get; set; }
        string PrimaryAttributeCube { get; set; }
        string PrimaryAttributeField { get; set; }
        string SecondaryAttributeCube { get; set; }
        string SecondaryAttributeField { get; set; }
    }

    /// <summary>Stored override settings of one cube.</summary>
    public interface ICubeSettings : IPureCubeSettings
    {
        string Cube { get; }
    }

    /// <summary>Stored override settings of one dimension.</summary>
    public interface IDimensionSettings : IPureDimensionSettings
    {
        string Cube { get; }
        string Dimension { get; }
    }

    public interface ICubeSettingsCollection
    {
        ICubeSettings Find(string cube);
        ICubeSettings Add(string cube);
    }

    public interface IDimensionSettingsCollection
    {
        IDimensionSettings Find(string cube, string dimension);
        IDimensionSettings Add(string cube, string dimension);
    }

    /// <summary>Names the cube or dimension whose settings changed.</summary>
    public class OlapSettingsPath
    {
        public enum Type
        {
            Cube,
            Dimension
        }

        public Type PathType { get; set; }
        public string Cube { get; set; }
        public string Dimension { get; set; }
    }

    public class OlapSettingsChangedEventArgs : EventArgs
    {
        public OlapSettingsPath Path { get; set; }
    }

    /// <summary>Plain holder for dimension settings that are not stored (the defaults in effect).</summary>
    internal class VirtualDimensionSettings : IPureDimensionSettings
    {
        public bool Accessible { get; set; }
        public bool UseAttributeCache { get; set; }
        public CacheMode DimensionCacheMode { get; set; }
        public string RefreshMode { get; set; }
        public string PrimaryAttributeCube { get; set; }
        public string PrimaryAttributeField { get; set; }
        public string SecondaryAttributeCube { get; set; }
        public string SecondaryAttributeField { get; set; }
    }
}
