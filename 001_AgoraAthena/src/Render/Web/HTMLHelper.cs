/*
 * Builds HTML markup and JSON fragments as strings, one tag or key at a time, for callers that
 * join them into a page or a response body. Every builder gets its whitespace from debugTab and
 * debugLine, so tabs and newlines appear only when the instance was created in debug mode, and
 * output is otherwise compact. Attribute maps come from the comma-and-equals syntax of
 * newAttributeArray and are rendered by TagAttribute with encoded values. BaseHTMLWrapper and
 * HeadTagWrapper build the page shell around body markup the caller has already built. JSONObject,
 * JSONArray and JSONObjectKey leave comma placement to the caller through showComma flags.
 */
using System.Text;
using System.Collections.Generic;
using System.Drawing;
using System;

namespace Agora.Athena.Render.Web
{
	public class HTMLHelper
	{
		/// <summary>
		/// When true, debugTab and debugLine emit tabs and newlines; when false every builder
		/// produces unindented single-line output.
		/// </summary>
		private bool _IsDebug;
		private StylesheetHelper _StyleSheet;	
			
		public HTMLHelper(bool IsDebug, StylesheetHelper StyleSheet)
		{
			this._IsDebug=IsDebug;
			this._StyleSheet=StyleSheet;
		}
		
		public string escapeHTML(string HTML)
		{
			// Ampersands must be escaped first, or each "&lt;" made below would turn into
			// "&amp;lt;"; example: "a<b & c" becomes "a&lt;b &amp; c".
			HTML=HTML.Replace("&","&amp;");
			HTML=HTML.Replace("<","&lt;");
			HTML=HTML.Replace(">","&gt;");
			//the markup formatting uses these tags so they are a special case
			HTML=HTML.Replace("&lt;M:V&gt;", "<M:V>");
			HTML=HTML.Replace("&lt;/M:V&gt;", "</M:V>");
		    return HTML;
		}
		
		public string escapeJSONValue(string value)
		{
			// Double quotes become the token *quot* rather than a backslash escape, and
			// backslashes are doubled, so a"b\c becomes a*quot*b\\c; null passes through as null.
			if(value!=null)
				return value.Replace("\"","*quot*").Replace("\\","\\\\");
			else
				return value;
		}

		public string ColorToHTML(Color Color){
			// ColorTranslator.ToHtml gives a color name for named colors and a #RRGGBB hex string
			// otherwise.
			return System.Drawing.ColorTranslator.ToHtml(Color);
		}
		
		/// <summary>
		/// HeadTagWrapper also uses this wrapper to emit the IE-only style blocks inside a comment.
		/// </summary>
		public string Comment(string CommentText, int tabs){
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			str.Append("<!-- ");
			str.Append(CommentText);
			str.Append(" -->");
			str.Append(debugLine());
			return str.ToString();
		}
		
		public string StrongTag(bool end)
		{
			StringBuilder str=new StringBuilder();
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("strong>");
			return str.ToString();
		}


		/// <summary>
		/// Parses "key=value,key=value" into a dictionary; for example, "id=main, class=a  b" gives
		/// id→"main" and class→"a b". Entries that are empty, or whose key or value is empty after
		/// trimming, are dropped. Each non-empty entry must contain '=', and text after a second
		/// '=' is ignored. A repeated key makes Dictionary.Add throw. Values cannot contain commas.
		/// </summary>
		public Dictionary<string, string> newAttributeArray(string attributeKeyStr){
			Dictionary<string, string> returnAttList=new Dictionary<string, string>();
			if(attributeKeyStr!=null){
				string[] attributeSeries=attributeKeyStr.Split(',');
				string[] attributeProp=null;
				for(int i=0; i<attributeSeries.Length;i++){
					if(attributeSeries[i].Length>0){
						attributeProp=attributeSeries[i].Split('=');
						attributeProp[0]=attributeProp[0].Trim();
						attributeProp[1]=attributeProp[1].Trim();
						//clean up value....
						while(attributeProp[1].Length>0 && attributeProp[1].IndexOf("  ")>= 0){attributeProp[1]=attributeProp[1].Replace("  "," ");}
						if(attributeProp[0].Length>0 && attributeProp[1].Length>0){
							returnAttList.Add(attributeProp[0], attributeProp[1]);
						}
					}
				}
			}
			return returnAttList;
		}
		
		
		/// <summary>
		/// Returns null for a null map; StringBuilder.Append ignores a null string, so callers can
		/// append the result directly and get no attributes.
		/// </summary>
		private string TagAttribute(Dictionary<string, string> attributes){
			if(attributes!=null){
				StringBuilder str=new StringBuilder();
				foreach(KeyValuePair<string,string> att in attributes){
					str.Append(TagAttribute(att.Key, att.Value));
				}
				return str.ToString();
			}else{
				return null;
			}
		}
		
		/// <summary>
		/// Produces ` name="value"` with a leading space so it can follow a tag name directly; only
		/// the value is HTML-encoded, and the name is written as given.
		/// </summary>
		private string TagAttribute(string attName, string attValue){
			StringBuilder att=new StringBuilder();
			att.Append(" ");
			att.Append(attName);
			att.Append("=\"");
			att.Append(System.Net.WebUtility.HtmlEncode(attValue));
			att.Append("\"");
			return att.ToString();
		}

		
		public string SpanTag(bool end)
		{
			return SpanTag(end, null);
		}
		/// <summary>
		/// A map passed with end true is written onto the closing tag as well.
		/// </summary>
		public string SpanTag(bool end, Dictionary<string, string> attributeList)
		{
			StringBuilder str=new StringBuilder();
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("span");
			str.Append(this.TagAttribute(attributeList));
			str.Append(">");
			return str.ToString();
		}	
		
		public string DivTag(bool end)
		{
			return DivTag(end, 0, null, true);
		}	
		public string DivTag(bool end, bool lineBreak)
		{
			return DivTag(end, 0, null, lineBreak);
		}	
		public string DivTag(bool end, int tabs)
		{
			return DivTag(end, tabs, null, true);
		}
		public string DivTag(Dictionary<string, string> attributeList)
		{
			return DivTag(false, 0, attributeList, true);
		}	
		public string DivTag(int tabs, Dictionary<string, string> attributeList)
		{
			return DivTag(false, tabs, attributeList, true);
		}	
		public string DivTag(int tabs, Dictionary<string, string> attributeList, bool lineBreak)
		{
			return DivTag(false, tabs, attributeList, lineBreak);
		}	
		/// <summary>
		/// Every DivTag overload lands here; the defaults are no indentation, no attributes and a
		/// trailing newline in debug mode.
		/// </summary>
		public string DivTag(bool end, int tabs, Dictionary<string, string> attributeList, bool lineBreak)
		{
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("div");
			str.Append(this.TagAttribute(attributeList));
			str.Append(">");
			if(lineBreak){str.Append(debugLine());}
			return str.ToString();
		}	
		
		public string ParagraphTag(bool end){
			StringBuilder str=new StringBuilder();
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("p");
			str.Append(">");
			return str.ToString();	
		}
		
		public string LineBreak(){
			return "<br />";
		}
		
		public string ImgTag(string id, string src, string alt, string className)
		{
			return ImgTag(id, src, alt, className, null, 0,0);
		}
		public string ImgTag(string id, string src, string alt, string className, Dictionary<string, string> attributeList)
		{
			return ImgTag(id, src, alt, className, attributeList, 0,0);
		}
		
		public string ImgTag(string id, string src, string alt, string className, int width, int height)
		{
			return ImgTag(id, src, alt, className, null, width, height);
		}
		
		/// <summary>
		/// src and alt are always written, but id and class only when non-null, and width or height
		/// only when greater than 0, which is how the shorter overloads leave them out.
		/// </summary>
		public string ImgTag(string id, string src, string alt, string className, Dictionary<string, string> attributeList,  int width, int height)
		{
			StringBuilder strB=new StringBuilder();
			strB.Append("<img");
			if(id!=null){strB.Append(this.TagAttribute("id",id));}
			strB.Append(this.TagAttribute("src",src));
			strB.Append(this.TagAttribute("alt",alt));
			if(className!=null){strB.Append(this.TagAttribute("class",className));}
			if(width>0){strB.Append(this.TagAttribute("width",width.ToString()));}
			if(height>0){strB.Append(this.TagAttribute("height",height.ToString()));}
			if(attributeList!=null){strB.Append(this.TagAttribute(attributeList));};
			strB.Append(" />");
			return strB.ToString();
		}
		
		public string ListTag(bool end, int tabs)
		{
			return ListTag(end, tabs, ListTypes.Unordered);
		}
		
		public string ListTag(bool end, int tabs, ListTypes listType)
		{
			return ListTag(end, tabs, listType, null);
		}
		public string ListTag(bool end, int tabs, ListTypes listType, Dictionary<string, string> attributeList)
		{
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			str.Append("<");
			if(end)
			{str.Append("/");}
			// Ordered gives "ol", and any other ListTypes value gives "ul".
			str.Append((listType==ListTypes.Ordered)?"o":"u");
			str.Append("l");
			str.Append(this.TagAttribute(attributeList));
			str.Append(">");
			str.Append(debugLine());
			return str.ToString();
		}
		
		public string ListItemTag(bool end, int tabs, bool lineBreak){
			return ListItemTag(end, tabs, lineBreak, null);
		}
		
		public string ListItemTag(bool end, int tabs, bool lineBreak, Dictionary<string, string> attributeList)
		{
			StringBuilder str=new StringBuilder();
			// Only opening items are indented, so a closing tag sits right after the item's
			// content.
			if(!end){str.Append(debugTab(tabs));}
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("li");
			str.Append(TagAttribute(attributeList));
			str.Append(">");
			if(lineBreak){str.Append(debugLine());}
			return str.ToString();
		}
		
		public string LinkTag(bool end)
		{
			return LinkTag(end, null, null, null, null);
		}		
		
		public string LinkTag(string linkURL, string target, string id, string className)
		{
			return LinkTag(false, linkURL, target, id, className);
		}
		
		/// <summary>
		/// The overload that takes only end passes every attribute as null, so this produces a bare
		/// "&lt;a&gt;" or "&lt;/a&gt;".
		/// </summary>
		public string LinkTag(bool end, string linkURL, string target, string id, string className)
		{
			StringBuilder str=new StringBuilder();
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("a");
			if(linkURL!=null){str.Append(this.TagAttribute("href",linkURL));}
			if(target!=null){str.Append(this.TagAttribute("target",target));}
			if(id!=null){str.Append(this.TagAttribute("id",id));}
			if(className!=null){str.Append(this.TagAttribute("class",className));}
			str.Append(">");
			return str.ToString();
		}
		
		/// <summary>
		/// name fills both the id and name attributes, and every value is HTML-encoded.
		/// </summary>
		public string InputTag(int tabs, string type, string name, string value)
		{
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			str.Append("<input type=\"");
			str.Append(System.Net.WebUtility.HtmlEncode(type));
			str.Append("\" id=\"");
			str.Append(System.Net.WebUtility.HtmlEncode(name));
			str.Append("\" name=\"");
			str.Append(System.Net.WebUtility.HtmlEncode(name));
			str.Append("\" value=\"");
			str.Append(System.Net.WebUtility.HtmlEncode(value));
			str.Append("\" />");
			str.Append(debugLine());
			return str.ToString();
		}
		
		public string debugLine(){
			if(!_IsDebug){return "";}
			return "\n";
		}
		
		/// <summary>
		/// Example: in debug mode, repetition 3 gives three tab characters; zero, a negative count
		/// or non-debug mode gives an empty string.
		/// </summary>
		public string debugTab(int repetition){
			if(_IsDebug && repetition>0){
				string str="\t";
				for(int i=1; i<repetition;i++){
					str+="\t";
				}
				return str;
			}else{
				return "";
			}
		}
		
		/// <summary>
		/// Edits InnerHTML in place instead of returning a string. The html, head and opening body
		/// markup is inserted at position 0, and the closing body and html tags are appended, so
		/// the caller's builder ends up holding the whole page.
		/// </summary>
		public void BaseHTMLWrapper(StringBuilder InnerHTML, string pageTitle, System.Collections.ArrayList scriptTags, 
														string bodyOnLoadJS, System.Collections.ArrayList cssImports, 
														string[] cssText, string[] IEOnlyCssText, bool ShowScrollBars){
			StringBuilder str=new StringBuilder();
			str.Append(HTMLTag(false));
			str.Append(HeadTagWrapper(pageTitle, scriptTags, cssImports, cssText, IEOnlyCssText));
			// With scroll bars hidden, the body gets class="noScroll" and scroll="no" through the
			// same attribute syntax newAttributeArray parses.
			str.Append(BodyTag(false, bodyOnLoadJS, 
									(!ShowScrollBars?this.newAttributeArray("class=noScroll,scroll=no"):null)));
			//wrap inner html in the html/body
			InnerHTML.Insert(0,str.ToString());
			InnerHTML.Append(BodyTag(true));
			InnerHTML.Append(HTMLTag(true));
		}
		
		private string HTMLTag(bool end){
			// The xmlns:M declaration binds the M prefix used by the <M:V> tags that escapeHTML
			// lets through unescaped.
			return "<"+(end?"/":"")+"html xmlns=\"http://www.w3.org/1999/xhtml\" xmlns:M=\"\">"+debugLine();
		}
		
		private string BodyTag(bool end)
		{
			return BodyTag(end, null);
		}
		
		private string BodyTag(bool end, string bodyOnLoadJS){
			return BodyTag(end, bodyOnLoadJS, null);
		}
		private string BodyTag(bool end, string bodyOnLoadJS, Dictionary<string, string> attributeList)
		{
			// onload is written only on the opening tag, and only when script text is supplied.
			return "<"+(end?"/":"")+"body"+
						(!end && bodyOnLoadJS!=null?TagAttribute("onload", bodyOnLoadJS):"")+
						this.TagAttribute(attributeList)+">"+debugLine();
		}
		
		public string HeadTagWrapper(){
			return HeadTagWrapper(null, null, null, null, null);
		}
		
		public string HeadTagWrapper(string pageTitle, System.Collections.ArrayList scriptTags, 
														System.Collections.ArrayList cssImports, 
														string[] cssText, string[] IEOnlyCssText){
			StringBuilder str=new StringBuilder();
			str.Append(HeadTag(false));
			if(pageTitle!=null){str.Append(this.TitleTag(pageTitle));}
			if(scriptTags!=null){
				for(int i=0; i< scriptTags.Count;i++)
					str.Append(this.ScriptTag(scriptTags[i].ToString(), null));
			}
			if(cssImports!=null){str.Append(this.StyleTag(cssImports));}
			if(IEOnlyCssText!=null){
				for(int i=0; i<IEOnlyCssText.Length; i++){
					// Each IE-only sheet goes inside a comment whose text opens with "[if IE]>"
					// and ends with "<![endif]".
					str.Append(Comment("[if IE]>"+debugLine()+
						StyleTag(IEOnlyCssText[i], 1, newAttributeArray("id=IESheet"+i))+
						debugTab(1)+"<![endif]",1));
				}
			}			
			if(cssText!=null){
				for(int i=0; i<cssText.Length; i++){
					str.Append(this.StyleTag(cssText[i], 1, newAttributeArray("id=dataSheet"+i)));	
				}
			}
			str.Append(HeadTag(true));
			return str.ToString();
		}
		
		private string HeadTag(bool end){
			return "<"+(end?"/":"")+"head>"+debugLine();
		}
		
		private string TitleTag(string pageTitle){
			return debugTab(1)+"<title>"+System.Net.WebUtility.HtmlEncode(pageTitle)+"</title>"+debugLine();
		}
		
		private string MetaTag(string metaName, string metaValue){
			return debugTab(1)+"<meta name=\""+System.Net.WebUtility.HtmlEncode(metaName)+"\" value=\""+System.Net.WebUtility.HtmlEncode(metaValue)+"\" />"+debugLine();
		}
		
		/// <summary>
		/// A source path produces an empty external script element; without one, jsCodeBlock
		/// becomes the inline body.
		/// </summary>
		private string ScriptTag(string jsSource, string jsCodeBlock){
			return debugTab(1)+"<script language=\"JavaScript\" type=\"text/javascript\""+
										((jsSource!=null)?" src=\""+System.Net.WebUtility.HtmlEncode(jsSource)+"\"":"")+">"+
										((jsSource!=null)?"":jsCodeBlock)+
										"</script>"+debugLine();
		}
		
		private string StyleTag(System.Collections.ArrayList cssImports){
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(1)+"<!--"+debugLine());
				for(int i=0; i<cssImports.Count;i++){
					str.Append(debugTab(2)+"@import url(\""+cssImports[i]+"\");"+debugLine());
				}
			str.Append(debugTab(1)+"-->"+debugLine());
			return this.StyleTag(str.ToString(), 1, this.newAttributeArray("id=cssImports"));
		}
		
		public string StyleTag(string cssText, int tabs, Dictionary<string, string> attributeList){
			// Wraps cssText between an opening style tag, which carries type="text/css" and the
			// given attributes, and a closing style tag; both are indented one level.
			return this.StyleTag(false, 1, attributeList)+
					cssText+
					this.StyleTag(true, 1, null);
		}
		
		private string StyleTag(bool end, int tabs, Dictionary<string, string> attributeList){
			return debugTab(tabs)+"<"+(end?"/":"")+"style"+
						(!end?" type=\"text/css\"":"")+
						this.TagAttribute(attributeList)+">"+
						debugLine();
		}
		
		/// <summary>
		/// Builds a link element with rel="stylesheet" and type="text/css"; all four values are
		/// HTML-encoded.
		/// </summary>
		private string LinkTagStyleSheet(int tabs, string href, string media){
			return this.LinkTag(tabs, "stylesheet", "text/css", href, media);
		}
		
		private string LinkTag(int tabs, string rel, string type, string href, string media){
			return debugTab(tabs)+"<link rel=\""+System.Net.WebUtility.HtmlEncode(rel)+"\" type=\""+System.Net.WebUtility.HtmlEncode(type)+"\" href=\""+System.Net.WebUtility.HtmlEncode(href)+"\" media=\""+System.Net.WebUtility.HtmlEncode(media)+"\" />"+debugLine();
		}
		
		
		public string TableTag(Dictionary<string, string> attributeList)
		{
			return TableTag(false, attributeList);
		}
		
		public string TableTag(Dictionary<string, string> attributeList, int tabs)
		{
			return TableTag(false, attributeList, tabs);
		}
		
		public string TableTag(bool end, int tabs)
		{
			return TableTag(end, null, tabs);
		}
		
		public string TableTag(bool end, Dictionary<string, string> attributeList)
		{
			return TableTag(end, attributeList, 0);
		}
		
		/// <summary>
		/// The table overloads default to no attributes and no indentation; in debug mode each
		/// table tag ends with a newline.
		/// </summary>
		public string TableTag(bool end, Dictionary<string, string> attributeList, int tabs)
		{
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("table");
			str.Append(this.TagAttribute(attributeList));
			str.Append(">");
			str.Append(debugLine());
			return str.ToString();
		}
		
		public string TableColGroupTag(bool end, int tabs)
		{
			return TableColGroupTag(end, null, tabs);
		}
		
		public string TableColGroupTag(bool end, Dictionary<string, string> attributeList)
		{
			return TableColGroupTag(end, attributeList, 0);
		}
		
		public string TableColGroupTag(bool end, Dictionary<string, string> attributeList, int tabs)
		{
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("colgroup");
			str.Append(this.TagAttribute(attributeList));
			str.Append(">");
			str.Append(debugLine());
			return str.ToString();
		}
		
		public string TableColTag()
		{
			return TableColTag(1);
		}
		
		public string TableColTag(int tabs)
		{
			return TableColTag(tabs, null);
		}		
		
		public string TableColTag(int tabs, Dictionary<string, string> attributeList)
		{
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			str.Append("<col");
			str.Append(this.TagAttribute(attributeList));
			str.Append(" />");
			str.Append(debugLine());
			return str.ToString();
		}
		
		public string TableTHeadTag(bool end, int tabs)
		{
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("thead>");
			str.Append(debugLine());
			return str.ToString();
		}
		
		public string TableTBodyTag(bool end, int tabs)
		{
			return TableTBodyTag(end, null, tabs);
		}
		
		public string TableTBodyTag(bool end, Dictionary<string, string> attributeList, int tabs)
		{
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("tbody");
			str.Append(this.TagAttribute(attributeList));
			str.Append(">");
			str.Append(debugLine());
			return str.ToString();
		}
		
		public string TableTFootTag(bool end, int tabs)
		{
			return debugTab(tabs)+"<"+(end?"/":"")+"tfoot>"+debugLine();
		}
		
		public string TableRowTag(bool end, int tabs)
		{
			return TableRowTag(end, null, tabs);
		}
		
		public string TableRowTag(bool end, Dictionary<string, string> attributeList, int tabs)
		{
			StringBuilder str=new StringBuilder();
			str.Append(this.debugTab(tabs));
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("tr");
			// Attributes are written only on the opening row tag.
			if(!end)
			{str.Append(this.TagAttribute(attributeList));}
			str.Append(">");
			str.Append(debugLine());			
			return str.ToString();
		}
		
		public string TableHeadTag(Dictionary<string, string> attributeList, int tabs)
		{
			return TableHeadTag(false, attributeList, tabs);
		}
		
		public string TableHeadTag(bool end, int tabs)
		{
			return TableHeadTag(end, null, tabs);
		}
		
		public string TableHeadTag(bool end, Dictionary<string, string> attributeList, int tabs)
		{
			StringBuilder str=new StringBuilder();
			// A header cell indents only its opening tag and ends the line only after its closing
			// tag, so in debug mode with tabs 2 a header comes out as "\t\t<th>Name</th>" followed
			// by a newline.
			if(!end){str.Append(this.debugTab(tabs));}
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("th");
			str.Append(this.TagAttribute(attributeList));
			str.Append(">");
			if(end){str.Append(debugLine());}
			return str.ToString();
		}
		
		public string TableCellTag(bool end, int tabs)
		{
			return TableCellTag(end, null, tabs);
		}
		
		public string TableCellTag(bool end, Dictionary<string, string> attributeList, int tabs)
		{
			StringBuilder str=new StringBuilder();
			// Same layout as header cells, except that attributes are written only on the opening
			// tag.
			if(!end){str.Append(this.debugTab(tabs));}
			str.Append("<");
			if(end)
			{str.Append("/");}
			str.Append("td");
			if(!end)
			{str.Append(this.TagAttribute(attributeList));}
			str.Append(">");
			if(end){str.Append(debugLine());}
			return str.ToString();
		}
		
		/* JSON Objects for HTTP Responses */
		public string JSONObject(bool end)
		{
			return JSONObject(end, false, 0);
		}

		public string JSONObject(bool end, int tabs)
		{
			return JSONObject(end, false, tabs);
		}
		
		public string JSONObject(bool end, bool showComma)
		{
			return JSONObject(end, showComma, 0);
		}

		/// <summary>
		/// Commas separate sibling objects. An opening tag with showComma gets a leading comma
		/// (",{"), and a closing tag gets a trailing one ("},"). The caller marks either the start
		/// of the next object or the end of the previous one, not both.
		/// </summary>
		public string JSONObject(bool end, bool showComma, int tabs)
		{
			StringBuilder str=new StringBuilder();
			if(end)
			{
				str.Append(debugTab(tabs));
				str.Append("}");
				if(showComma){str.Append(",");}
			}else{
				str.Append(debugTab(tabs));
				if(showComma)
				{	
					str.Append(debugTab(tabs));
					str.Append(",");
				}
				str.Append("{");
			}
			str.Append(debugLine());
			return str.ToString();
		}

		public string JSONArray(bool end)
		{
			return JSONArray(end, false, 0);
		}
		
		public string JSONArray(bool end, bool showComma)
		{
			return JSONArray(end, showComma, 0, true);
		}
		
		public string JSONArray(bool end, bool showComma, bool lineBreak)
		{
			return JSONArray(end, showComma, 0, lineBreak);
		}

		public string JSONArray(bool end, bool showComma, int tabs)
		{
			return JSONArray(end, showComma, tabs, true);
		}
		
		/// <summary>
		/// Uses the same comma rule as JSONObject, ",[" when opening and "]," when closing; with
		/// lineBreak false, the next output stays on the same line.
		/// </summary>
		public string JSONArray(bool end, bool showComma, int tabs, bool lineBreak)
		{
			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			if(end){
				str.Append("]");
				if(showComma){str.Append(",");}
			}else{
			    if(showComma){str.Append(",");}
				str.Append("[");
			}
			if(lineBreak){str.Append(debugLine());}
			return str.ToString();
		}
		
		public string JSONObjectKey(int tabs, string keyName, string keyValue, bool showComma)
		{
			return JSONObjectKey(tabs, keyName, keyValue, showComma, false, false,false);
		}

		
		/// <summary>
		/// A null value passed with leaveObjectOpen lets the caller write only "key:" and follow it
		/// with a nested object or array.
		/// </summary>
		public string JSONObjectKey(int tabs, string keyName, bool showComma, bool showCommaAtStart, bool leaveObjectOpen)
		{
			return JSONObjectKey(tabs, keyName, null, showComma, showCommaAtStart, leaveObjectOpen,false);
		}
		
		public string JSONObjectKey(int tabs, string keyName, bool showComma, bool showCommaAtStart, bool leaveObjectOpen, bool dontProtectValue)
		{
			return JSONObjectKey(tabs, keyName, null, showComma, showCommaAtStart, leaveObjectOpen, dontProtectValue);
		}
		
		public string JSONObjectKey(int tabs, string keyName, string keyValue, bool showComma, bool showCommaAtStart)
		{
			return JSONObjectKey(tabs, keyName, keyValue, showComma, showCommaAtStart, false,false);
		}
		/// <summary>
		/// Writes one key:value pair and chooses how to write the value. Text wrapped in braces is
		/// a nested object, written raw. The literal "null" is written raw. Integers, comma-free
		/// doubles and True/False (lowercased) are written raw as numbers and booleans. Everything
		/// else is quoted and passed through escapeJSONValue. Example: key "3", value "2.5" and
		/// showComma true give 3:2.5, while key "name" and value a"b give "name":"a*quot*b",.
		/// </summary>
		public string JSONObjectKey(int tabs, string keyName, string keyValue, bool showComma, bool showCommaAtStart, bool leaveObjectOpen, bool dontProtectValue)
		{
		    int numKeyName=0;
		    // int.TryParse returns 0 both for "0" and for non-numeric text, so "0" is forced to 1
		    // to mark it numeric. Positive numeric keys are later written unquoted; negative
		    // numbers and other text are quoted.
		    int.TryParse(keyName, out numKeyName);
		    if(keyName=="0"){numKeyName=1;}
		    
		    bool isNotJSValue=false;
		    if(keyValue!=null && keyValue.IndexOf("{")==0 && keyValue.LastIndexOf("}")==keyValue.Length-1){
		        isNotJSValue=true;
		        // In debug mode, the nested object moves to its own line, indented one tab less
		        // than the key.
		        keyValue=debugLine()+debugTab(tabs-1)+keyValue;
		    }else if(keyValue=="null"){
		        dontProtectValue=true;
		    }else{
                    	int isNum=0;
                    	int.TryParse(keyValue, out isNum);
                        // The same zero rule as for the key.
                        if(keyValue=="0"){isNum=1;}
                        
                        bool isBool=false;
                        if(keyValue=="False"||keyValue=="True"){isBool=true;}
                        
                        double isDbl=0.00;
                        //Exclude arrays from being integers or doubles
                        if(keyValue!=null && keyValue.IndexOf(",")==-1){
                            // A parse that yields NaN is rejected, so such text stays a quoted
                            // string.
                            if(double.TryParse(keyValue, out isDbl) && !double.IsNaN(isDbl)){isNum=1;}
                        }
                        
                        if(isBool){
                            keyValue=keyValue.ToLower();
                        }
                        
                        if(isBool || isNum>0){
                            isNotJSValue=true;
                        }
            }
            
            // Only quoted string values have newlines turned into <br /> and carriage returns
            // dropped; for example, "a\r\nb" becomes "a<br />b".
            if(!isNotJSValue && keyValue!=null && !dontProtectValue){
                keyValue=keyValue.Replace("\n", "<br />");
                keyValue=keyValue.Replace("\r", "");
            }

			StringBuilder str=new StringBuilder();
			str.Append(debugTab(tabs));
			// showCommaAtStart moves the separator in front of the key instead of after the value;
			// without showComma no comma is written at all.
			if(showComma){if(showCommaAtStart){str.Append(",");}}
			if(numKeyName>0){
				str.Append(keyName);
			}else{
				str.Append("\""+keyName+"\"");
			}
			str.Append(":");
			// With leaveObjectOpen, only the indentation, the optional leading comma and "key:"
			// are emitted; there is no value, trailing comma or newline.
			if(!leaveObjectOpen){
				if(isNotJSValue || dontProtectValue){
				  str.Append(keyValue);
				}else{
				  str.Append("\"");
				  if(!dontProtectValue){
						str.Append(escapeJSONValue(keyValue));
				  }else{
						str.Append(keyValue);
				  }
				  str.Append("\"");
				}
			  if(showComma && !showCommaAtStart){str.Append(",");}
			  str.Append(debugLine());
			}
			return str.ToString();
		}		
		
		/// <summary>
		/// Wraps text in a positioned div. The class is whatever OutStyleSheet.Add returns for a
		/// rule holding margins and size, keyed "#id" or "textbox" plus its Count. " tip" is
		/// appended for tooltip types, and VisibleTooltip also adds a visible style. With no
		/// stylesheet and a non-tooltip type, the class value is empty, so newAttributeArray drops
		/// it.
		/// </summary>
		public string textboxWrapper(TextboxTypes type, string id, string text, int posLeft, 
									int posTop, int Width, int Height, int tabs, 
									AthenaWebRenderStylesheet OutStyleSheet)
		{
		    //<div id=id class=CorrectionText style="margin-left:{PosLeft}px;margin-top:{PosTop}px;height:{Height}px; width:{Width}px;">{content}</div> 
		    StringBuilder tbWrap=new StringBuilder();
		    // The id falls back to the literal "#ReplaceID#" when null. The opening div has no
		    // trailing newline, so the text follows directly, and the closing DivTag supplies the
		    // newline.
		    tbWrap.Append(this.DivTag(
		                    tabs,
		                    this.newAttributeArray("id="+(id==null?"#ReplaceID#":id)+
		                                            ",class="+
		                                            (OutStyleSheet==null?""
		                                                :OutStyleSheet.Add((id!=null?"#"+id:"textbox"+OutStyleSheet.Count),
													"margin-left:"+posLeft+"px;margin-top:"+posTop+"px;"+
													"height:"+Height+"px; width:"+Width+"px"))+
		                                            ((type==TextboxTypes.HiddenTooltip || type==TextboxTypes.VisibleTooltip)?" tip":null)+
		                                            (type==TextboxTypes.VisibleTooltip?",style=visibility:visible;":"")
		                                        ),
                                     false));
		    tbWrap.Append(text);
		    tbWrap.Append(this.DivTag(true, tabs));
			return tbWrap.ToString();
		}	
		
	} /* End HTMLHelper Class */
}
