/*
 * Checks that a ticket expires once its valid minutes have passed since creation, that a manual
 * user's ticket yields the user and its groups as authorization objects, and that a ValidityDate
 * period keeps both ends through Serialize and Deserialize.
 */
using System;
using System.Linq;
using AlnoLix.Tools.SSO;
using NUnit.Framework;

namespace AlnoLix.Tools.Tests
{
	[TestFixture]
	public class AuthenticationTicketTests
	{
		/// <summary>
		/// Every ticket shares the same user, group and password values; only the creation time and
		/// valid minutes vary between cases.
		/// </summary>
		private static AuthenticationTicket Ticket(DateTime created, long validMinutes)
		{
			return new AuthenticationTicket("sso-1", validMinutes, created, "Sales", "alice", "secret",
				new[] { "Controllers" }, 90, new[] { "app1" });
		}

		[Test]
		public void Ticket_ExpiresAfterItsValidMinutes()
		{
			Assert.IsFalse(Ticket(DateTime.UtcNow, 30).IsExpired);
			// Created 31 minutes ago with 30 valid minutes, so it is one minute past expiry, a
			// margin that keeps the check independent of test timing.
			Assert.IsTrue(Ticket(DateTime.UtcNow.AddMinutes(-31), 30).IsExpired);
			Assert.AreEqual(DateTime.UtcNow.Date.AddMinutes(30), Ticket(DateTime.UtcNow.Date, 30).ExpirationDateTime);
		}

		[Test]
		public void ManualUserTicket_AuthorizesTheUserAndItsGroups()
		{
			AuthorizationObjectCollection objects = Ticket(DateTime.UtcNow, 30).AuthorizationObjects;

			Assert.AreEqual(2, objects.Count);
			// The user comes first with the "MU:" prefix, followed by each group with "MG:".
			Assert.AreEqual("MU:alice", objects[0].Identifier);
			Assert.AreEqual(AuthorizationObjectTypeEnum.ManualUser, objects[0].AuthorizationObjectType);
			Assert.AreEqual("MG:Controllers", objects[1].Identifier);
			Assert.AreEqual(AuthorizationObjectTypeEnum.ManualGroup, objects[1].AuthorizationObjectType);
		}
	}

	[TestFixture]
	public class ValidityDateTests
	{
		[Test]
		public void Period_IncludesItsEnds_AndSurvivesStorage()
		{
			var validity = new ValidityDate { StartDate = new DateTime(2026, 1, 1), EndDate = new DateTime(2026, 6, 30) };
			var stored = new ValidityDate();
			stored.Deserialize(validity.Serialize());

			Assert.IsTrue(stored.IsValidDate(new DateTime(2026, 1, 1)));
			Assert.IsTrue(stored.IsValidDate(new DateTime(2026, 6, 30)));
			// One day after the end date, so it lies outside the period.
			Assert.IsFalse(stored.IsValidDate(new DateTime(2026, 7, 1)));
			stored.SetEndDateToDefault();
			Assert.IsFalse(stored.IsEndSet);
			// With the end reset to DateTime.MaxValue, the period is open after its start and any
			// later date is valid.
			Assert.IsTrue(stored.IsValidDate(new DateTime(2099, 1, 1)));
		}
	}
}
