/*
 * Supplies schema tables for the design surface through the provider connection, after fixing the
 * product and superfield the schema is scoped to. The scope is one hyphen-joined string of
 * product, superfield code and superfield. It comes from the caller's restrictions, from a lookup
 * dialog on the first unrestricted call, or is rebuilt from the values kept from an earlier call.
 * Dispose closes and releases the connection.
 */
using System;
using System.Data;
using System.Data.OleDb;
using Microsoft.DataWarehouse.Design;
namespace Agora.DataProvider.V20.DataWarehouseExtensions
{
	internal class LsAgWarehouseSchema : Microsoft.DataWarehouse.Design.IDbSchema 
	{
		public LsAgWarehouseSchema()
		{

		}

		#region IDbSchema Member
		LsAgConnection20 _connection;
		string _product = "";
		string _superfield = "";
		string _superfieldCode = "";


		System.Data.Common.DbConnection Microsoft.DataWarehouse.Design.IDbSchema.DbConnection {
			set { _connection = (LsAgConnection20) value; }
			get { return _connection; }
		}

		void Microsoft.DataWarehouse.Design.IDbSchema.Dispose() 
		{
			if(_connection != null)
			{
				_connection.Close();
				_connection.Dispose();
				_connection = null;
			}
		}

		/// <summary>
		/// The scope string must have at least three hyphen-separated parts, or the Split indexing
		/// throws; for example "A-B-C" stores _product "A", _superfieldCode "B" and _superfield
		/// "C".
		/// </summary>
		DataTable Microsoft.DataWarehouse.Design.IDbSchema.GetSchema(string collectionName, string[] restrictionValues) 
		{
			if(restrictionValues == null)
			{
				if(_product == "")
				{
					LsAgDataWarehouseSchemaLookup f = new LsAgDataWarehouseSchemaLookup();
					f.Connection = _connection;
					f.ShowDialog();
					// Cancel returns an empty table and leaves _product empty, so the next
					// unrestricted call shows the dialog again.
					if(f.DialogResult == System.Windows.Forms.DialogResult.Cancel)
					{
						return new DataTable();
					}
					// Only the first element is filled, and the second stays null.
					restrictionValues = new string[2];
					restrictionValues[0] = f.Schema;
					f.Dispose();
					_product = restrictionValues[0].Split('-')[0];
					_superfieldCode = restrictionValues[0].Split('-')[1];
					_superfield = restrictionValues[0].Split('-')[2];
				}
				else
				{
					restrictionValues = new string[2];
					restrictionValues[0] = _product+"-"+_superfieldCode+"-"+_superfield;
				}
			}
			else if (restrictionValues[0] == null) 
			{
				// A caller array with a null first entry is filled in place from the stored
				// values.
				restrictionValues[0] = _product+"-"+_superfieldCode+"-"+_superfield; 
			}
			else
			{
				_product = restrictionValues[0].Split('-')[0];
				_superfieldCode = restrictionValues[0].Split('-')[1];
				_superfield = restrictionValues[0].Split('-')[2];
			}

			// The flag is set before every restricted lookup; the two overloads below query the
			// connection without setting it.
			_connection.IsAnalysisServices = true;
			return _connection.GetSchema(collectionName,restrictionValues);
		}

		System.Data.DataTable Microsoft.DataWarehouse.Design.IDbSchema.GetSchema(string collectionName) 
		{
			return _connection.GetSchema(collectionName);
		}

		System.Data.DataTable Microsoft.DataWarehouse.Design.IDbSchema.GetSchema()
		{
			return _connection.GetSchema();
		}
		#endregion

	}
}
