/*
 * Holds only an empty internal constructor; it has no fields or methods.
 */
using AlnoLix.ServerAPI.Connect;
using AlnoLix.ServerAPI.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace  AlnoLix_ComTree60
{
	internal class ClassFactoryPlanning
	{
		#region class methods

		/// Initialize
		protected internal ClassFactoryPlanning()
		{
		}

		#endregion
	}
}
