using System;
using System.Collections;
using System.Collections.Generic;
using Torvodex.Reporting.DatabaseInterfaces;

namespace Torvodex.Reporting.DatabaseObjectModel.Olap
{
    /// <summary>Kind of an OLAP dimension.</summary>
    public enum DimensionType
    {
        Regular,
        Time,
        Measure
    }

    /// <summary>
    /// How far the server supports the zero-suppressing filter function FilterZS: not at all, for one
    /// list on the other axis (Filter1), for several (FilterX), or directly on the axis (Filter0).
    /// </summary>
    public enum FilterFunctionSupport
    {
        None,
        Filter1,
        FilterX,
        Filter0
    }

    public interface ILevel
    {
        bool HasUnaryOperator { get; }
    }

    public interface IHierarchy : IHierarchyBase
    {
        IEnumerable Levels { get; }
        string DisplayFolder { get; }
        IEnumerable<INamedSet> NamedSets { get; }
    }

    public interface IDimension : INamedDbObject
    {
        DimensionType DimensionType { get; }
        IEnumerable Hierarchies { get; }
        IEnumerable<INamedSet> NamedSets { get; }
    }

    public interface IDimensions : IEnumerable
    {
    }

    public interface ICube : INamedDbObject
    {
        IDimensions Dimensions { get; }
        IDimensions MeasureDimensions { get; }
        CubeType CubeType { get; }
        DateTime LastSchemaUpdate { get; }
        DateTime LastDataUpdate { get; }
        CubeWritableState IsWritable { get; }
        IEnumerable<IKPI> KPIs { get; }
        SapVariables SapVariables { get; }
        bool ValidateMember(string member);
        bool ValidateMember(string member, string dimension, string hierarchy, IOlapMemberInfo info);
        bool IsMemberUniqueName(string memberUniqueName);
        bool GetMemberUNamefromCaption(string memberCaption, out string memberUName, out string hierarchyUName);
    }

    public interface ICubes : IEnumerable
    {
        ICube this[string name] { get; }
    }

    /// <summary>The rows of a query's result, read one after another.</summary>
    public interface IDataSet
    {
        void Close();
    }

    /// <summary>An OLAP database behind a database alias: its product, its cubes, and MDX execution.</summary>
    public interface IOlapDatabase
    {
        DatabaseDescriptor Descriptor { get; }
        ICubes Cubes { get; }
        IDataSet ExecuteDataSet(string mdx);
    }
}

