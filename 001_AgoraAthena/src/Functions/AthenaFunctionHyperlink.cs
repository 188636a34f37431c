/*
 * Implements HYPERLINK, which stores a URL on the cell that holds the formula and returns a label
 * as the cell's value. The constructor marks the cell as needing a clean-up event, subscribes to
 * that event and fires the sheet's dirty notification for the cell before it resolves one or two
 * parameters. Each evaluation writes the URL from the first argument to the cell. When the
 * clean-up event fires, the handler removes the URL and unsubscribes.
 */
using Agora.Common.Calculon;

namespace Agora.Athena.Functions
{
	public class AthenaFunctionHyperlink : FunctionBase
	{
		
		private const string _functionName = "HYPERLINK";
		private Agora.Athena.Datasources.AthenaCell _cell;
        /// <summary>
        /// Stays Unknown until the first ToValue call, because the label's type depends on which
        /// argument supplies it.
        /// </summary>
        private Identities _returnType = Identities.Unknown;
		
		public AthenaFunctionHyperlink(Agora.Athena.Datasources.AthenaCell cell, string parameters, ReferenceProviderList providers)
		{
			_cell = cell;
			_cell.RequiresCleanEvent = true;
			_cell.AthenaCellCleanUp += new Agora.Athena.Datasources.AthenaCellCleanUpHandler(_cell_AthenaCellCleanUp);
			this._cell.Sheet.FireAthenaCellDirty(this._cell.Row, this._cell.Column); 
				
			this.ResolveParameters(parameters, providers);
			if(this.Parameters.Count == 0 || this.Parameters.Count > 2)
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 or 2 parameters.");
			}
			for(int i = 0; i < this.Parameters.Count; i++)
			{
				if(this.Parameters[i].IsCollection)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i+1) + ")"));
				}
				
			}

		}

		/// <summary>
		/// Unsubscribing with a new delegate instance works because delegates for the same method
		/// and target compare equal.
		/// </summary>
		private void _cell_AthenaCellCleanUp(string newFormula)
		{
			this._cell.RemoveLinkURL();
			//Don't re encounter this after you have already done it once
			_cell.AthenaCellCleanUp -= new Agora.Athena.Datasources.AthenaCellCleanUpHandler(_cell_AthenaCellCleanUp);
		}

		public override string Display()
		{
			return base.DisplayFunction(_functionName);
		}

        public override Identities ReturnType
        {
            get { return _returnType; }
        }

		public override object ToValue()
		{
			// The URL is rewritten on every evaluation. The label is the second argument when one
			// is given; otherwise it is the URL text, so HYPERLINK("x") shows "x" and reports
			// String.
			this._cell.SetLinkURL(Parameters[0].ToValue().ToString());
			if (Parameters.Count == 2)
			{
                _returnType = Parameters[1].ReturnType;
				return Parameters[1].ToValue();
			}
            else
            {
                _returnType = Identities.String;
                return Parameters[0].ToValue().ToString();
            }

		}
	}
}
