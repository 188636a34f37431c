// Missing from the tree: the Oracle (ODP) provider's options page AlnoLix.ProviderODP.uscOracleOptionsPage
// (the provider assembly is not in the tree), which the COS registration wizard's Oracle options page
// shows: connection lifetime and timeout, pooling and pool sizes.
using System.Windows.Forms;

namespace AlnoLix.ProviderODP
{
	/// <summary>
	/// Editor for the options of an Oracle connection. It has six numeric fields and three check
	/// boxes in a two-column table, and each one is exposed as an int or bool property.
	/// </summary>
	public class uscOracleOptionsPage : UserControl
	{
		/// <summary>
		/// Default and range of each field: lifetime 0 within 0–86400, timeout 15 within 0–3600,
		/// increment 5 and decrement 1 within 1–1000, minimum 1 within 0–1000, maximum 100 within
		/// 1–1000.
		/// </summary>
		private readonly NumericUpDown numLifeTime = New(0, 0, 86400);
		private readonly NumericUpDown numConnTimeout = New(15, 0, 3600);
		private readonly NumericUpDown numIncPoolSize = New(5, 1, 1000);
		private readonly NumericUpDown numDecPoolSize = New(1, 1, 1000);
		private readonly NumericUpDown numMinPoolSize = New(1, 0, 1000);
		private readonly NumericUpDown numMaxPoolSize = New(100, 1, 1000);
		private readonly CheckBox chkPersistSecInfo = new CheckBox { Text = "Persist security info" };
		private readonly CheckBox chkEnlist = new CheckBox { Text = "Enlist", Checked = true };
		private readonly CheckBox chkPooling = new CheckBox { Text = "Pooling", Checked = true };

		/// <summary>
		/// The initializer sets Minimum and Maximum before Value. A default such as 86400 would
		/// exceed NumericUpDown's own maximum of 100 if Value came first.
		/// </summary>
		private static NumericUpDown New(int value, int min, int max)
		{
			return new NumericUpDown { Minimum = min, Maximum = max, Value = value };
		}

		public uscOracleOptionsPage()
		{
			// The two-column table fills cell by cell, and each Row call adds a label and then its
			// input, so the two share a row. After the six rows, the three check boxes take the
			// next cells: two on one row and one on the row after.
			TableLayoutPanel table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2 };
			Row(table, "Connection lifetime", numLifeTime);
			Row(table, "Connection timeout", numConnTimeout);
			Row(table, "Increment pool size", numIncPoolSize);
			Row(table, "Decrement pool size", numDecPoolSize);
			Row(table, "Minimum pool size", numMinPoolSize);
			Row(table, "Maximum pool size", numMaxPoolSize);
			table.Controls.Add(chkPersistSecInfo);
			table.Controls.Add(chkEnlist);
			table.Controls.Add(chkPooling);
			Controls.Add(table);
		}

		private static void Row(TableLayoutPanel table, string text, Control input)
		{
			table.Controls.Add(new Label { Text = text, AutoSize = true });
			table.Controls.Add(input);
		}

		/// <summary>
		/// The int cast loses nothing, because the fields keep NumericUpDown's default of no
		/// decimal places. A setter value outside a field's range makes NumericUpDown throw
		/// ArgumentOutOfRangeException.
		/// </summary>
		public int LifeTime { get { return (int)numLifeTime.Value; } set { numLifeTime.Value = value; } }
		public int ConnTimeout { get { return (int)numConnTimeout.Value; } set { numConnTimeout.Value = value; } }
		public int IncPoolSize { get { return (int)numIncPoolSize.Value; } set { numIncPoolSize.Value = value; } }
		public int DecPoolSize { get { return (int)numDecPoolSize.Value; } set { numDecPoolSize.Value = value; } }
		public int MinPoolSize { get { return (int)numMinPoolSize.Value; } set { numMinPoolSize.Value = value; } }
		public int MaxPoolSize { get { return (int)numMaxPoolSize.Value; } set { numMaxPoolSize.Value = value; } }
		public bool PersistSecInfo { get { return chkPersistSecInfo.Checked; } set { chkPersistSecInfo.Checked = value; } }
		public bool Enlist { get { return chkEnlist.Checked; } set { chkEnlist.Checked = value; } }
		public bool Pooling { get { return chkPooling.Checked; } set { chkPooling.Checked = value; } }
	}
}
