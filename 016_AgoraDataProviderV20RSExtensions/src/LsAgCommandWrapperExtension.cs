/*
 * Adapts a provider's System.Data command to the Reporting Services command interface. Parameters
 * it creates are wrapped as ParameterMultiValueWrapper, and readers it returns are wrapped as
 * DataReaderWrapper. Execution is bracketed by saving and restoring command state through the
 * CommandWrapper base.
 */
using Microsoft.ReportingServices.Interfaces;
using Microsoft.ReportingServices.DataProcessing;
using Microsoft.ReportingServices.DataExtensions;
using Agora.DataProvider.V20;

namespace Agora.DataProvider.V20.RSExtensions
{
	// LsAgCommandWrapperExtension wraps the command object and is returned
	// when IDbConnection::CreateCommand is called.
	// All methods and properties call through to the wrapped command.
	internal class LsAgCommandWrapperExtension : CommandWrapper
	{
		public LsAgCommandWrapperExtension(System.Data.IDbCommand command)
			: base(command)
		{
		}

		public override IDataParameter CreateParameter()
		{
			return new ParameterMultiValueWrapper(UnderlyingCommand.CreateParameter());
		}

		public override IDataReader ExecuteReader(CommandBehavior behavior)
		{
			string name;
			System.Collections.ArrayList savedParams;
			int savedParamsCount;
			Microsoft.ReportingServices.DataProcessing.IDataReader dr;

			// Saves the parameter list, its count and a name before execution, so they can be
			// handed back unchanged afterwards.
			base.SaveCommandObject(out savedParams, out savedParamsCount, out name);
			try
			{
				// The enum cast maps the Reporting Services behavior to System.Data by numeric
				// value.
				dr = new DataReaderWrapper(UnderlyingCommand.ExecuteReader((System.Data.CommandBehavior) behavior));
			}

			finally
			{
				// Runs in finally, so the saved state is restored even when ExecuteReader throws.
				base.RestoreCommandObject(savedParams, savedParamsCount, name);

			}
			return dr;
		}
	}
}
