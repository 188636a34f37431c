using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.I18N;

namespace LansaRio.Common.Util.Io
{
  /// <summary>
  ///  Exceptions of this type are thrown when any error is occured while extracting zip entry file
  /// </summary>
  public class ExtractZipEntryException : SSException
  {
    /// <summary>
    /// The placeholders are filled, in order, from the entry, file and cause context values passed
    /// to the constructor. SSException finds this field by reflection through its name.
    /// </summary>
    static internal readonly string __SSRES__USER = "Error encountered in extracting entry '{0}' from file '{1}': {2}.";
  
    /// <summary>
    /// SSException reads this private constant by reflection through its name, so renaming it makes
    /// the id fall back to the unassigned text.
    /// </summary>
    private const string EXCEPTION_ID = "1-5";

    public ExtractZipEntryException(string entry, string file, string cause) : base(entry, file, cause) { }
    
  }
}
