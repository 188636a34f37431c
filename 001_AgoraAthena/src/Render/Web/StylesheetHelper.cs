/*
 * Looks up a single declaration inside an inline CSS style string.
 */
namespace Agora.Athena.Render.Web
{
	public class StylesheetHelper
	{
		private bool _IsDebug;	
				
		public StylesheetHelper(bool IsDebug)
		{
			_IsDebug=IsDebug;
		}
		
		/// <summary>
		/// Returns the first ';'-separated member that contains StyleName anywhere, or null; for
		/// example, "color:red;width:5px" with "width" and true gives "5px;".
		/// </summary>
		public string GetStyleFromStr(string StyleStr, string StyleName, bool ReturnValueOnly){
		    char[] styleSplitChar={';'};
		    char[] propSplitChar={':'};
		    string[] styleMembers=StyleStr.Split(styleSplitChar);
		    foreach(string style in styleMembers){
		        if(style.IndexOf(StyleName) > -1 ){
		            if(!ReturnValueOnly){return style;}
		            return style.Split(propSplitChar)[1]+";";
		        }
		    }
		    return null;
		}
	} /* End StylesheetHelper Class */
}
