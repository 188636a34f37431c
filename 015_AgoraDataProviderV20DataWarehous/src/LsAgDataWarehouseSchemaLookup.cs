/*
 * Shows a fixed dialog that lists every superfield value of every product on a connection and
 * returns the chosen one as a restriction string. The caller sets Connection before showing the
 * form, because OnLoad queries its Products collection and then, for each product, its
 * Superfields. Each row keeps a hidden Schema key alongside a display text. OK closes the form
 * only when a row is selected, and Schema returns "" unless the dialog ended with OK.
 */
using System;
using System.Data;
using System.Windows.Forms;

namespace Agora.DataProvider.V20.DataWarehouseExtensions
{
	/// <summary>
	/// The warehouse schema's restriction dialog: lists the superfield values of every product
	/// on the connection (its "Products" and "Superfields" schema collections) and gives the
	/// chosen one as "product-superfieldCode-superfield".
	/// </summary>
	internal class LsAgDataWarehouseSchemaLookup : Form
	{
		/// <summary>
		/// Must be set before the form loads; OnLoad uses it without a null check.
		/// </summary>
		internal LsAgConnection20 Connection;
		internal ListBox lstSchema = new ListBox();
		internal Button btnOK = new Button();
		private Button btnCancel = new Button();

		public LsAgDataWarehouseSchemaLookup()
		{
			Text = "Product and superfield";
			ClientSize = new System.Drawing.Size(424, 255);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterScreen;
			lstSchema.SetBounds(12, 12, 400, 200);
			btnOK.SetBounds(256, 220, 75, 23);
			btnOK.Text = "OK";
			btnOK.Click += new EventHandler(btnOK_Click);
			btnCancel.SetBounds(337, 220, 75, 23);
			btnCancel.Text = "Cancel";
			// Only Cancel carries a fixed DialogResult; OK sets one in its handler, so it does
			// nothing without a selection.
			btnCancel.DialogResult = DialogResult.Cancel;
			AcceptButton = btnOK;
			CancelButton = btnCancel;
			Controls.AddRange(new Control[] { lstSchema, btnOK, btnCancel });
		}

		/// <summary>The chosen restriction, "" before OK.</summary>
		public string Schema
		{
			get
			{
				if (DialogResult != DialogResult.OK || lstSchema.SelectedItem == null) return "";
				// Items are DataRowView because the list is bound to a DataTable.
				return ((DataRowView)lstSchema.SelectedItem)["Schema"].ToString();
			}
		}

		protected override void OnLoad(EventArgs e)
		{
			DataTable choices = new DataTable();
			choices.Columns.Add("Schema");
			choices.Columns.Add("Text");
			foreach (DataRow product in Connection.GetSchema("Products", new string[0]).Rows)
			{
				// One Superfields query per product, restricted by that product's Code.
				foreach (DataRow value in Connection.GetSchema("Superfields", new string[] { product["Code"].ToString() }).Rows)
				{
					// For product P, code SF and value V1 this gives the key "P-SF-V1" and the
					// text "P / V1 " followed by the description.
					choices.Rows.Add(value["Product"] + "-" + value["SuperfieldCode"] + "-" + value["SuperfieldValue"],
						value["Product"] + " / " + value["SuperfieldValue"] + " " + value["Description"]);
				}
			}
			lstSchema.DisplayMember = "Text";
			lstSchema.DataSource = choices;
			// Called after binding, so Load handlers already see the filled list.
			base.OnLoad(e);
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			if (lstSchema.SelectedItem == null) return;
			// Setting DialogResult on a modal form closes it.
			DialogResult = DialogResult.OK;
		}
	}
}
