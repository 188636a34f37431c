/*
 * Holds the date range and display format for a date-time sub-control, defaulting to the full
 * range a DateTimePicker accepts and the short format; Clone copies all three values into a given
 * instance or a new one.
 */
using System;
using System.Windows.Forms;

namespace Torvodex.ListControls.Data
{
	internal class DateTimeData : ExtraControlData
	{
		private DateTime	_startTime;
		private DateTime	_endTime;
		private DateTimePickerFormat	_format;
		
		public				DateTimeData()
								: base()
							{
								_startTime = DateTimePicker.MinDateTime;
								_endTime = DateTimePicker.MaxDateTime;
								_format = DateTimePickerFormat.Short;
							}

		public override ExtraControlData Clone( ExtraControlData clone )
		{
			DateTimeData	data;
			// A null argument makes Clone allocate the target; otherwise the caller's instance is
			// filled and returned.
			if ( clone == null )
				data = new DateTimeData();
			else
				data = clone as DateTimeData;
			data._startTime = _startTime;
			data._endTime = _endTime;
			data._format = _format;
			return data;
		}

		public DateTime		StartTime
		{
			get { return _startTime; }
			set { _startTime = value; }
		}
		
		public DateTime		EndTime
		{
			get { return _endTime; }
			set { _endTime = value; }
		}
		
		public DateTimePickerFormat			DateTimeFormat
		{
			get { return _format; }
			set { _format = value; }
		}
	}
}
