/*
 * Round-trips values through XmlBuilder and XmlLoader and checks that bad input is reported as
 * false rather than thrown. The first test writes strings, numbers, a bool, an enum, a custom
 * Point, a null and a nested element with an attribute. It then reads each one back through the
 * loader's selection stack. The second test checks that a failed conversion and a missing element
 * both return false.
 */
using System;
using System.Collections.Generic;
using NUnit.Framework;
using Torvodex.Common.Tools.Xml;

namespace Torvodex.Common.Tests
{
	[TestFixture]
	public class XmlTests
	{
		private enum Shape { Square, Circle }

		private sealed class Point
		{
			public int X;
			public int Y;
		}

		// Converters are registered the way derived loaders and builders of the program do it.
		private sealed class PointBuilder : XmlBuilder
		{
			/// <summary>
			/// Static constructors run before the first instance is made, so the converters exist
			/// before the builder writes or the loader reads; Point {2,5} is written as "2,5".
			/// </summary>
			static PointBuilder() { RegisterConverter(typeof(Point), value => ((Point)value).X + "," + ((Point)value).Y); }
			public PointBuilder(string root, int version) : base(root, version) { }
		}

		private sealed class PointLoader : XmlLoader
		{
			/// <summary>
			/// Splitting "2,5" at the comma gives X = 2 and Y = 5, so this format must match
			/// PointBuilder's.
			/// </summary>
			static PointLoader() { RegisterConverter(typeof(Point), text => new Point { X = int.Parse(text.Split(',')[0]), Y = int.Parse(text.Split(',')[1]) }); }
			public PointLoader(string xml) : base(xml) { }
		}

		[Test]
		public void BuiltDocument_IsReadBack()
		{
			var id = Guid.NewGuid();
			var builder = new PointBuilder("Root", 3);
			builder.AddElement("Name", "cube");
			builder.AddElement("Count", 7);
			builder.AddElement("Enabled", true);
			builder.AddElement("Shape", Shape.Circle);
			builder.AddElement<string>("Missing", null);
			builder.AddElement("Where", new Point { X = 2, Y = 5 });
			builder.BeginElement("Items");
			builder.AddAttribute("ID", id);
			builder.AddElement("Item", "a");
			builder.AddElement("Item", "b");
			builder.EndElement();

			var loader = new PointLoader(builder.Result);
			string name = null, missing = "kept";
			int count;
			bool enabled;
			Shape shape;
			Point where;
			Guid readId;
			var items = new List<string>();

			Assert.AreEqual(3, loader.CustomVersion);
			loader.ReadElement<string>("Name", value => name = value);
			Assert.IsTrue(loader.ReadElement("Count", out count));
			Assert.IsTrue(loader.ReadElement("Enabled", out enabled));
			Assert.IsTrue(loader.ReadElement("Shape", out shape));
			// The test expects this read to fail, so the callback never runs and missing keeps
			// "kept".
			Assert.IsFalse(loader.ReadElement<string>("Missing", value => missing = value));
			Assert.IsTrue(loader.ReadElement("Where", out where));
			Assert.IsTrue(loader.SelectElement("Items"));
			Assert.IsTrue(loader.ReadAttribute("ID", out readId));
			// Items holds two Item elements; the ID attribute does not count.
			Assert.AreEqual(2, loader.NodesCount);
			// Each Item is selected in turn, so the name-less ReadElement reads that Item's own
			// text.
			loader.ForEachChildElement(() => { string item; loader.ReadElement(out item); items.Add(item); });
			loader.UnselectElement();

			Assert.AreEqual("cube", name);
			Assert.AreEqual(7, count);
			Assert.IsTrue(enabled);
			Assert.AreEqual(Shape.Circle, shape);
			Assert.AreEqual("kept", missing);
			Assert.AreEqual(new[] { 2, 5 }, new[] { where.X, where.Y });
			Assert.AreEqual(id, readId);
			CollectionAssert.AreEqual(new[] { "a", "b" }, items);
			// UnselectElement returned the loader to the root after Items.
			Assert.AreEqual("Root", loader.NodeName);
		}

		[Test]
		public void UnreadableValue_IsReportedNotThrown()
		{
			var builder = new XmlBuilder("Root");
			builder.AddElement("Count", "many");
			int count;

			// "many" cannot become an int, so the read returns false instead of throwing.
			Assert.IsFalse(new XmlLoader(builder.Result).ReadElement("Count", out count));
			Assert.IsFalse(new XmlLoader(builder.Result).SelectElement("Nothing"));
		}
	}
}
