using System;

namespace Torvodex.Common.ObjectModel
{
    /// <summary>The kind of a shared medium (a file of the repository that reports show or play).</summary>
    public enum SharedMediumType
    {
        Unknown,
        Picture,
        Icon,
        Animation,
        Sound,
        Movie
    }

    /// <summary>A picture, icon, sound or movie kept in the repository for the project's reports.</summary>
    public interface ISharedMedium
    {
        Guid ID { get; }
        string FileName { get; }
        string Description { get; }
        SharedMediumType Type { get; }
    }
}
