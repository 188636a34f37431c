/*
 * Adds general extension methods to every type by declaring them in the System namespace:
 * membership tests, null checks and a deep copy.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace System 
{
    public static class Extensions
    {
        public static bool In<T>(this T predicate, params T[] values) 
        {
            return predicate.In(values.ToList());
        }
        public static bool In<T>(this T predicate, IEnumerable<T> values) 
        {
            // Compares using each element's Equals, so a null element in values throws
            // NullReferenceException; an empty sequence returns false.
            return values.Any(t => t.Equals(predicate));
        }

        

        /// <summary>
        /// Because these are extension methods, they can be called on a null reference without
        /// throwing.
        /// </summary>
        public static bool IsNull( this Object predicate) 
        {
            return predicate == null;
        }

        public static bool HasValue( this Object predicate) 
        {
            return !predicate.IsNull();
        }
        public static bool IsNotNull( this Object predicate) 
        {
            return !predicate.IsNull();
        }

        public static T DeepCopy<T>(this T sourceObject)
        {
            // Round-trips the object through DataContractSerializer in memory, so T must be
            // data-contract serializable. Position is reset to 0 so that ReadObject reads from the
            // start of what was written.
            var dataContractSerializer = new System.Runtime.Serialization.DataContractSerializer(typeof(T));
            T target;
            using (var t = new System.IO.MemoryStream())
            {
                dataContractSerializer.WriteObject(t, sourceObject);
                t.Position = 0;
                target = (T)dataContractSerializer.ReadObject(t);
            }
            return target;
        }

    }
}
