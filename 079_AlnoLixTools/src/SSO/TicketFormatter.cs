using System;
using System.Globalization;

namespace AlnoLix.Tools.SSO
{
	/// <summary>
	/// The text form of a manual user's authentication ticket as the sign-in service hands it out:
	/// "ssoID|creation (UTC, yyyyMMddHHmmss)|valid minutes|password lifetime|user name".
	/// </summary>
	public static class TicketFormatter
	{
		private const char Separator = '|';
		private const string DateFormat = "yyyyMMddHHmmss";

		public static string Serialize(AuthenticationTicket ticket)
		{
			return string.Join(Separator.ToString(), new string[] {
				ticket.SsoID,
				ticket.CreationDateTime.ToString(DateFormat, CultureInfo.InvariantCulture),
				ticket.ValidMinutes.ToString(CultureInfo.InvariantCulture),
				ticket.PasswordLifeTime.ToString(CultureInfo.InvariantCulture),
				ticket.Name });
		}

		/// <summary>The ticket of a text that Serialize wrote; the user name may hold the separator.</summary>
		public static AuthenticationTicket Deserialize(string ticket)
		{
			string[] parts = (ticket ?? string.Empty).Split(new char[] { Separator }, 5);
			if (parts.Length != 5)
				throw new DWCoreNotSupportedArgumentException("ticket", ticket);
			return new AuthenticationTicket(parts[0],
				long.Parse(parts[2], CultureInfo.InvariantCulture),
				DateTime.SpecifyKind(DateTime.ParseExact(parts[1], DateFormat, CultureInfo.InvariantCulture), DateTimeKind.Utc),
				string.Empty, parts[4], string.Empty, new string[0],
				int.Parse(parts[3], CultureInfo.InvariantCulture), new string[0]);
		}
	}
}
