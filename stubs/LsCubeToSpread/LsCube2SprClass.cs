// Stand-in for LsCubeToSpread, the maker's COM converter that turns a Vision Executive cube (.lcb)
// and its query into a FarPoint Spread 6 sheet; it can't be had. This plain stand-in converts
// nothing: convertCubeToSpread fails and getErrorMessage says so.
namespace LsCubeToSpread
{
	public class LsCube2SprClass
	{
		private string _errorMessage = "";

		public bool convertCubeToSpread(string cubeFilename, string cube2Filename, string spreadFilename, string queryBuffer)
		{
			_errorMessage = "Cubes can't be converted to Spread 6.0 sheets here (" + System.IO.Path.GetFileName(cubeFilename) + ")";
			return false;
		}

		public string getErrorMessage()
		{
			return _errorMessage;
		}
	}
}
