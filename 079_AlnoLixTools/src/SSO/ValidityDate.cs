using System;
using System.Globalization;
using System.IO;
using System.Text;

namespace AlnoLix.Tools.SSO
{
	/// <summary>
	/// The period in which a manual user or group is valid. An unset start or end leaves that side
	/// open.
	/// </summary>
	public sealed class ValidityDate
	{
		private const String HEADER = "+COS-VALIDITY+";
		private const Int32 VERSION = 1;

		public ValidityDate()
		{
			SetStartDateToDefault();
			SetEndDateToDefault();
		}

		public DateTime StartDate { get; set; }
		public DateTime EndDate { get; set; }

		public bool IsStartSet
		{
			get { return StartDate != DateTime.MinValue; }
		}

		public bool IsEndSet
		{
			get { return EndDate != DateTime.MaxValue; }
		}

		public void SetStartDateToDefault()
		{
			StartDate = DateTime.MinValue;
		}

		public void SetEndDateToDefault()
		{
			EndDate = DateTime.MaxValue;
		}

		/// <summary>
		/// True when the date lies within the period, both ends included.
		/// </summary>
		public bool IsValidDate(DateTime date)
		{
			return (!IsStartSet || date >= StartDate) && (!IsEndSet || date <= EndDate);
		}

		public String Serialize()
		{
			var builder = new StringBuilder();
			using (var stream = new StringWriter(builder, CultureInfo.InvariantCulture))
			{
				stream.WriteLine(HEADER);
				stream.WriteLine(VERSION.ToString(CultureInfo.InvariantCulture));
				stream.WriteLine(IsStartSet ? StartDate.Ticks.ToString(CultureInfo.InvariantCulture) : String.Empty);
				stream.WriteLine(IsEndSet ? EndDate.Ticks.ToString(CultureInfo.InvariantCulture) : String.Empty);
			}
			return builder.ToString();
		}

		/// <summary>
		/// Reads what Serialize wrote; an empty input leaves both ends open.
		/// </summary>
		public void Deserialize(String input)
		{
			SetStartDateToDefault();
			SetEndDateToDefault();
			if (String.IsNullOrEmpty(input))
				return;
			using (var stream = new StringReader(input))
			{
				if (stream.ReadLine() != HEADER)
					throw new DWCoreNotSupportedArgumentException("input", input);
				stream.ReadLine();
				String start = stream.ReadLine();
				String end = stream.ReadLine();
				if (!String.IsNullOrEmpty(start))
					StartDate = new DateTime(Int64.Parse(start, CultureInfo.InvariantCulture));
				if (!String.IsNullOrEmpty(end))
					EndDate = new DateTime(Int64.Parse(end, CultureInfo.InvariantCulture));
			}
		}
	}
}
