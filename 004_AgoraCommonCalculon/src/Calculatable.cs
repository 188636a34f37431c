using System.Collections.Generic;
using System;

namespace Agora.Common.Calculon
{
  /// <summary>
  /// Defines a class represented in a calculation.
  /// </summary>
  public interface Calculatable
  {
    /// <summary>
    /// Gets the number of parameters that should contain help descriptions.
    /// </summary>
    int ParameterDescriptionCount { get; }

    /// <summary>
    /// Gets the parameter description for the given index.
    /// </summary>
    string GetParameterDescriptionAt(int index);

    /// <summary>
    /// outputs this instance as a calculation readable string.
    /// </summary>
    string Display();

    /// <summary>
    /// Gets the calculated value.
    /// </summary>
    object ToValue();

    /// <summary>
    /// Gets the calculated number value.
    /// </summary>
    decimal ToNumberValue();

    /// <summary>
    /// Returns true if the return type is number.
    /// </summary>
    bool IsNumberValue { get; }

    /// <summary>
    /// Gets the calculated bool value.
    /// </summary>
    bool ToBooleanValue();

    /// <summary>
    /// Gets the calculated date value.
    /// </summary>
    DateTime ToDateTimeValue();

    /// <summary>
    /// Gets the calculated string value.
    /// </summary>
    string ToStringValue();

    /// <summary>
    /// Gets whether the reference is a collection of references.
    /// </summary>
    bool IsCollection { get; }

    /// <summary>
    /// Gets the collection of references as an array.
    /// Will return null if no collection is present.
    /// </summary>
    Calculatable[] Collection { get; }

    /// <summary>
    /// Gets enumerating that iterates the collection and allows movement fore and aft and left and right in a two dimensional fashion
    /// of the collection.
    /// </summary>
    IEnumeratorCalculon<Calculatable> GetEnumerator();

    /// <summary>
    /// Gets the size the collection would be if iterated and moved fore and aft and left and right in a two dimensional fashion
    /// of the collection.
    /// </summary>
    int GetEnumeratorSize { get; }

    /// <summary>
    /// Gets or sets the parameters.
    /// </summary>
    List<Calculatable> Parameters { get; set; }

    /// <summary>
    /// Gets the return type.
    /// </summary>
    Identities ReturnType { get; }

    /// <summary>
    /// Gets whether this instance or any child instances returns volatile data.
    /// </summary>
    bool IsVolatile { get; }

    /// <summary>
    /// Gets whether our value should be precalculated but might not be always. An aggregate should use that.
    /// </summary>
    bool IsAggregator { get; }

    /// <summary>
    /// Gets whether this is a reference type.
    /// </summary>
    bool IsReference { get; }

    /// <summary>
    /// gets whether this is an identity.
    /// </summary>
    bool IsIdentity { get; }

    /// <summary>
    /// Gets/sets whether hidden values should be ignored.
    /// </summary>
    bool IgnoreHiddenValues { get; set; }
  }
}
