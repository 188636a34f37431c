/*
 * Checks that BirtParameterStorage parses parameter XML with an accented name and prompt text,
 * finds a parameter by name and by id, and keeps a list value without a label through a ToBytes
 * round trip. It also checks that the radio parameter entry takes the value added as preselected.
 * The fixture runs in a single-threaded apartment, the apartment Windows Forms controls expect.
 */
using Agora.ReportDesk.Documents.Birt;
using Agora.ReportDesk.Documents.Birt.Forms;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	/// <summary>
	/// A design's parameters with accents and a list value without label, and the radio parameter
	/// control.
	/// </summary>
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class BirtParameterTests
	{
		/// <summary>
		/// One scalar parameter with an accented name and prompt, and a selection list holding a
		/// single value with no label.
		/// </summary>
		private const string Parameters =
			"<parameters>\n<scalar-parameter name=\"Région\" id=\"7\">\n<text-property name=\"promptText\">Année fiscale</text-property>\n" +
			"<list-property name=\"selectionList\">\n<structure>\n<property name=\"value\">2024</property>\n</structure>\n</list-property>\n" +
			"</scalar-parameter>\n</parameters>";

		[Test]
		public void ParameterStorage_KeepsAccentsAndStoresAValueWithoutLabel()
		{
			BirtParameterStorage storage = new BirtParameterStorage(Parameters);
			// Found by name here, and by id 7 after the round trip below.
			BirtScalarParameter parameter = (BirtScalarParameter) storage.Find("Région");
			Assert.IsNotNull(parameter);
			Assert.AreEqual("Année fiscale", parameter.PromptText);

			// Parses the storage's own bytes again, so the value must survive serialisation.
			BirtScalarParameter stored = (BirtScalarParameter) new BirtParameterStorage(storage.ToBytes()).Find(7);
			Assert.AreEqual("2024", stored.Values[0].Value);
		}

		[Test]
		public void RadioEntry_ShowsItsButtonsAndTakesThePreselectedValue()
		{
			using (BirtRadioParameterEntry entry = new BirtRadioParameterEntry())
			{
				entry.AddValue(new BirtScalarParameter.ListValue("N", "North"), false);
				// The second value is added as preselected, so the entry's value becomes "S"
				// rather than the first value added.
				entry.AddValue(new BirtScalarParameter.ListValue("S", "South"), true);
				Assert.AreEqual("S", entry.Value);
				// After two values the entry still has exactly one direct child control.
				Assert.AreEqual(1, entry.Controls.Count);
			}
		}
	}
}
