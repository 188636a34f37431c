/*
 * Drives ctlValidity through its Value property. Setting a range raises ValueChanged, ValidateData
 * accepts an end after the start and rejects the reverse, and a value with only a start set reads
 * back with its end unset.
 */
using System;
using AlnoLix.Tools.SSO;
using NUnit.Framework;

namespace AlnoLix.Controls.Tests
{
	[TestFixture]
	public class ValidityTests
	{
		[Test]
		public void EditsTheValidityRangeAndRejectsAnEndBeforeTheStart()
		{
			using (var ctl = new ctlValidity())
			{
				var value = new ValidityDate { StartDate = new DateTime(2026, 5, 1), EndDate = new DateTime(2026, 6, 30) };
				int changes = 0;
				ctl.ValueChanged += (s, e) => changes++;
				ctl.Value = value;
				// Only checks that at least one change event fired; the exact count is not pinned.
				Assert.That(changes, Is.GreaterThan(0));
				Assert.That(ctl.ValidateData(), Is.True);
				Assert.That(ctl.Value.EndDate, Is.EqualTo(new DateTime(2026, 6, 30)));

				// Start and end swapped, so the end falls before the start.
				ctl.Value = new ValidityDate { StartDate = new DateTime(2026, 6, 30), EndDate = new DateTime(2026, 5, 1) };
				Assert.That(ctl.ValidateData(), Is.False);
			}
		}

		[Test]
		public void AnOpenLimitIsSavedAsTheDefault()
		{
			using (var ctl = new ctlValidity())
			{
				ctl.Value = new ValidityDate { StartDate = new DateTime(2026, 5, 1) };
				ValidityDate saved = ctl.Value;
				Assert.That(saved.IsStartSet, Is.True);
				Assert.That(saved.IsEndSet, Is.False);
			}
		}
	}
}
