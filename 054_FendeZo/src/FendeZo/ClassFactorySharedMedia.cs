using System.Reflection;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;

namespace FendeZo
{
	/// <summary>
	/// Moved to SharedMedia.dll due to Assembly <> COMTree mixup
	/// </summary>
	internal class ClassFactorySharedMedia
	{
		/// <summary>
		/// Kept as an empty internal type; it has no members here.
		/// </summary>
		protected internal ClassFactorySharedMedia()
        {
        }
	}
}
