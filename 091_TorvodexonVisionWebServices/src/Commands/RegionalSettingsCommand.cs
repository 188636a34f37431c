/*
 * Builds the engine command "RegionalSettings" from fifteen formatting values. The constructor
 * turns each value into a string. The override then writes one element per value into the
 * parameters. No InstanceId is written, because the class derives straight from Command.
 */
#region Using directives.
using System.Globalization;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "RegionalSettings": the browser's number, date and time formats for the session.
	/// </summary>
	public class RegionalSettingsCommand : Command
	{
		/// <summary>
		/// The element names pair with m_Values by position, so both arrays must keep the same
		/// order and length. The write loop indexes both with the same counter.
		/// </summary>
		private readonly string[] m_Names = { "decimal", "date", "time", "list", "thousand", "short_date", "language", "currency",
			"leading_zero", "digits", "currency_format", "time_format", "time_leading_zero", "measure", "timeshift" };
		private readonly string[] m_Values;

		public RegionalSettingsCommand(string sDecimal, string sDate, string sTime, string sList, string sThousand, string sShortDate,
			string sLanguage, string sCurrency, bool bLzero, int iDigits, int iCurrency, int iTime, bool bTLzero, int iMeasure, double dTimeshift)
			: base()
		{
			this.m_sCommandId = "RegionalSettings";
			// Flags become "1" or "0", and numbers use the invariant culture, so a timeshift of
			// 1.5 is always sent as "1.5", never "1,5". For example, bLzero true gives
			// <leading_zero>1</leading_zero>.
			m_Values = new string[] { sDecimal, sDate, sTime, sList, sThousand, sShortDate, sLanguage, sCurrency,
				bLzero ? "1" : "0", iDigits.ToString(CultureInfo.InvariantCulture), iCurrency.ToString(CultureInfo.InvariantCulture),
				iTime.ToString(CultureInfo.InvariantCulture), bTLzero ? "1" : "0", iMeasure.ToString(CultureInfo.InvariantCulture),
				dTimeshift.ToString(CultureInfo.InvariantCulture) };
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			// Null strings are replaced by empty ones before escaping. The names are written
			// without escaping, which works only because they are fixed plain identifiers.
			for (int i = 0; i < m_Names.Length; i++)
				buffer.Append("<").Append(m_Names[i]).Append(">").Append(SecurityElement.Escape(m_Values[i] ?? string.Empty)).Append("</").Append(m_Names[i]).Append(">");
		}
	}
}
