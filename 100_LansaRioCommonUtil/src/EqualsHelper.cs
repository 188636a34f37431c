using System;
using System.Collections;
using System.Collections.Generic;

namespace LansaRio.Common.Util
{
    /// <summary>
    /// Static helpers for equality with null, collection and float handling, and for building hash
    /// codes step by step.
    /// </summary>
    public static class EqualsHelper
    {
        /// <summary>
        /// This is an absolute tolerance. For example, 0.1f and 0.100005f are equal, but 0.1f and
        /// 0.10002f are not.
        /// </summary>
        private const float SINGLE_EPSILON = 0.00001f;

        /// <summary>Helper method for checking two objects for equality,
        /// handling the general special cases, and delegating
        /// to specialised Equals methods where appropriate.</summary>
        /// <param name="object1">first object to compare.</param>
        /// <param name="object2">second object to compare.</param>
        /// <returns>true if the objects are 'equal', false if not.</returns>
        public static bool Equals(object object1, object object2)
        {
            bool compareResult;
            // The IDictionary test has to stay ahead of the ICollection test, because every
            // IDictionary is also an ICollection. A null object2 with a non-null object1 reaches
            // object1.Equals(null).
            if (object1 == object2) compareResult = true;  // identical objects, or both null
            else if (object1 == null) compareResult = false;
            else if (object1 is IDictionary && object2 is IDictionary)
                compareResult = Equals((IDictionary)object1,(IDictionary)object2);
            else if (object1 is ICollection && object2 is ICollection)
                compareResult = Equals((ICollection)object1, (ICollection)object2);
            else compareResult = object1.Equals(object2);

            return compareResult;
        }

        /// <summary>Check an <code>ICollection</code> for exact equality to another</summary>
        /// <param name="collection1">first collection</param>
        /// <param name="collection2">second collection</param>
        /// <returns><code>true</code> if the collections are equal, <code>false</code> if not</returns>
        public static bool Equals(ICollection collection1, ICollection collection2)
        {
            return CollectionUtils.Equals(collection1,collection2);
        }

        /// <summary>Check an <code>IDictionary</code> for exact equality to another</summary>
        /// <param name="dictionary1">first dictionary</param>
        /// <param name="dictionary2">second dictionary</param>
        /// <returns><code>true</code> if the dictionaries are equal, <code>false</code> if not</returns>
        public static bool Equals(IDictionary dictionary1, IDictionary dictionary2)
        {
            return CollectionUtils.Equals(dictionary1,dictionary2);
        }

        /// <summary>Check an <code>ISet</code> for exact quality to another</summary>
        /// <param name="set1">first set</param>
        /// <param name="set2">second set</param>
        /// <returns><code>true</code> if the sets are equal, <code>false</code> if not</returns>
        public static bool Equals(ISet set1, ISet set2)
        {
            return CollectionUtils.Equals(set1,set2);
        }

        /// <summary>Checks two floating point numbers for equality to "almost"</summary>
        /// This relies on knowing the accuracy, of float
        /// which is 6 decimal places, so the method assumes that
        /// values must only be compared to that accuracy.
        /// e.g. 0.123456111 == 0.123456222 (these values are only equal from the 7th position onwards).
        /// <param name="float1">First float to compare</param>
        /// <param name="float2">Second float to compare</param>
        /// <returns>
        /// <code>true</code> if the floats are "almost" equal
        /// (to 6 decimal places), <code>false</code> otherwise
        /// </returns>
        public static bool Equals(float float1, float float2)
        {
            // The bound is inclusive. A NaN on either side gives a NaN difference, so the result
            // is false, even for NaN against NaN.
            return Math.Abs(float1 - float2) <= SINGLE_EPSILON;
        }

        public static bool EqualsGenerics<T>(ICollection<T> collection1, ICollection<T> collection2)
        {
            return CollectionUtils.EqualsGenerics(collection1, collection2);
        }

        /// <summary>Tests if a floating point number is greater than the another</summary>
        /// Relies on the accruacy of system float type. Values will only
        /// be compared to that accuracy
        /// <param name="first">First float to compare</param>
        /// <param name="second">Second float to compare</param>
        /// <returns>
        /// <code>true</code> if the first float is greater than the second
        /// to the accuracy of the system float type
        /// </returns>
        public static bool Greater(float first, float second)
        {
            // Values within the tolerance are not greater. For example, Greater(1.00002f, 1f) is
            // true, and Greater(1.000005f, 1f) is false.
            return (first - second) > SINGLE_EPSILON;
        }


        /// <summary>Compares two floats</summary>
        /// Relies on the accruacy of system float type. Values will only
        /// be compared to that accuracy
        /// <param name="first">First float to compare</param>
        /// <param name="second">Second float to compare</param>
        /// <returns>
        /// <code>0</code> if the floats are equal (to accuracy),
        /// <code>1</code> if the first is bigger, or
        /// <code>-1</code> if the second is bigger
        /// </returns>
        public static int Compare(float first, float second)
        {
            float difference = first - second;
            // A NaN difference fails the tolerance test, and Math.Sign then throws
            // ArithmeticException.
            return Math.Abs(difference) <= SINGLE_EPSILON ? 0 : Math.Sign(difference);
        }

        /// <summary>
        /// The string comparison here will also return true if the strings are the
        /// same apart form case. However the other part of the test will test for a 
        /// case sensitive comparison. Therefore THIS METHOD IS ONLY TO LOC CASE INSENSITIVELY
        /// NEVER USE IT FOR COMPARISON TESTING AS THIS WILL ONLY TEST FOR CASE INSENSITIVE
        /// EQUALITY
        /// </summary>
        public static bool EqualsIgnoreCase(string string1, string string2)
        {
            // The exact comparison comes first and covers two nulls. The upper-case comparison
            // needs both strings non-null and uses the current culture.
            return Equals((object)string1, (object)string2)
                || (string1 != null && string2 != null && string1.ToUpper().Equals(string2.ToUpper()));
        }

        /// <summary>
        /// Elements are folded in enumeration order, so order changes the result. An empty
        /// collection leaves currentResult unchanged, and a null collection multiplies it by 37.
        /// </summary>
        public static void HashCode(ICollection collection, ref int currentResult)
        {
            if (collection == null)
            {
                currentResult *= 37;
            }
            else
            {
                foreach (object o in collection)
                {
                    // Each element goes through the object overload, so a nested collection adds
                    // its own GetHashCode rather than its elements.
                    HashCode(o, ref currentResult);
                }
            }
        }

        public static void HashCode(object obj, ref int currentResult)
        {
            if (obj == null)
            {
                // A null value counts as a hash of 0.
                currentResult *= 37;
            }
            else
            {
                // Arithmetic wraps on overflow. For example, a currentResult of 17 with a hash of
                // 5 gives 17*37+5 = 634.
                currentResult = 37 * currentResult + obj.GetHashCode();
            }
        }

        public static void HashCode(int integer, ref int currentResult)
        {
            currentResult = 37 * currentResult + integer;
        }

        public static void HashCode(float number, ref int currentResult)
        {
            // This uses the exact float hash, so two values that Equals(float) accepts can still
            // hash differently.
            currentResult = 37 * currentResult + number.GetHashCode();
        }
    }
}
