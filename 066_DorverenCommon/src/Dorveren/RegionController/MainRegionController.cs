/*
 * Shows a view in the region named MainRegion: each call resolves a loader from the Unity
 * container, sets the region, module and view names on it, then calls LoadAsync.
 */
using Microsoft.Practices.Unity;
using System.Windows.Controls;
using Microsoft.Practices.Prism.Regions;
using Dorveren.Common.Controls.Helpers;

namespace Dorveren.RegionController
{
	public class MainRegionController
	{
		private readonly IUnityContainer container;

		public MainRegionController(IUnityContainer container)
		{
			this.container = container;
		}

		public void ShowView(string moduleName, string viewName)
		{
			IntermediateLoader _Loader = container.Resolve<IntermediateLoader>();
			_Loader.RegionName = "MainRegion";
			_Loader.ModuleName = moduleName;
			_Loader.ViewName = viewName;
			_Loader.LoadAsync();
		}
	}
}
