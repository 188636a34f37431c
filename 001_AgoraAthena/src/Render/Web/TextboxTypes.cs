namespace Agora.Athena.Render.Web
{
	/// <summary>
	/// Summary description for TextboxTypes.
	/// </summary>
	public enum TextboxTypes
	{
        /// <summary>
        /// The values are spaced in tens, apart from HiddenTooltip at 15.
        /// </summary>
        VisibleTooltip = 10,
	    HiddenTooltip=15,
		Image=20,
		Textbox=30,
		Chart=40,
		RangeSelectDiv=50,
        CellEditDiv = 60
	}
}
