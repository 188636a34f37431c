namespace LansaRio.Common.Util {
  using System;
  using System.Collections;
  using System.Runtime.CompilerServices;

  /// <summary>
  /// Compares keys by reference, so two distinct objects that are equal by value are still kept as
  /// separate keys.
  /// </summary>
  public class IdentityDictionary : Hashtable {

    /// <summary>
    /// Initializes a new instance of the IdentityDictionary class that is empty.
    /// </summary>
    public IdentityDictionary()
	: base(new EqualitityComparer()) {
    }

    private class EqualitityComparer : IEqualityComparer {
      public bool Equals(object x, object y) {
	return Object.ReferenceEquals(x, y);
      }
    
      public int GetHashCode(object obj) {
	// RuntimeHelpers.GetHashCode ignores any GetHashCode override, matching the reference
	// comparison in Equals.
	return RuntimeHelpers.GetHashCode(obj);
      }
    }
  }
}
