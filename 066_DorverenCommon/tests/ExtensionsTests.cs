/*
 * Checks two extension methods that need no UI host. In tests membership by equality against the
 * values given. DeepCopy must copy a data-contract object so that changing the copy leaves the
 * source as it was.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using NUnit.Framework;

namespace Dorveren.Common.Tests
{
    // Mono has no WPF (PresentationFramework), so only the library's code that needs no UI host runs here.
    [TestFixture]
    public class ExtensionsTests
    {
        /// <summary>
        /// A data-contract type with a reference-type member, so the test can tell a deep copy from
        /// one that shares the list.
        /// </summary>
        [DataContract]
        public class Filter
        {
            [DataMember] public string Column { get; set; }
            [DataMember] public List<string> Values { get; set; }
        }

        [Test]
        public void In_MatchesByEquals()
        {
            Assert.IsTrue("b".In("a", "b"));
            Assert.IsFalse("c".In("a", "b"));
            Assert.IsTrue(3.In(new List<int> { 1, 3 }));
            // A null receiver does not throw here; against the non-null "a" it gives false.
            Assert.IsFalse(((string)null).In("a"));
        }

        [Test]
        public void DeepCopy_CopiesTheWholeGraph()
        {
            var source = new Filter { Column = "Name", Values = new List<string> { "x" } };

            var copy = source.DeepCopy();
            // Adding to the copy's list must leave the source's list at its single item "x". A
            // copy that shared the list would fail the last assertion.
            copy.Values.Add("y");

            Assert.AreNotSame(source, copy);
            Assert.AreEqual("Name", copy.Column);
            CollectionAssert.AreEqual(new[] { "x" }, source.Values);
        }
    }
}
