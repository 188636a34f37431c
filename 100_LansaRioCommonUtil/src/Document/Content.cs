using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Document
{
  /// <summary>The super-type of Section and TableCell.
  /// A Content object may be contained by a TableCell or a Section, but not both.
  /// </summary>
  public class Content
  {
    /// <summary>
    /// Construct an empty content object
    /// </summary>
    public Content()
    {
    }

    /// <summary>Returns the Section which this Content belongs to or null if it doesn't 
    /// belong to any Section.
    /// </summary>
    public Section Section
    {
      // Null until the content is added to a section; the link is not cleared when the content is
      // moved.
      get
      {
        return _section;
      }
    }

    /// <summary>Returns the TableCell which this Content belongs to or null if it 
    /// doesn't belong to any TableCell.
    /// </summary>
    public TableCell TableCell
    {
      get
      {
        return _tableCell;
      }
    }

    /// <summary>This is an internal method allowing maintenance of book-keeping links 
    /// and you shouldn't need to use it. </summary>
    ///<param name='section'> The section that this Content is part of </param>
    internal void SetSection(Section section)
    {
      // The link cannot be set to null, so once set it can only point to another section.
      NullArgumentException.Check("section", section);
      _section = section;
    }

    /// <summary>This is an internal method allowing maintenance of book-keeping links 
    /// and you shouldn't need to use it. </summary>
    ///<param name='cell'> The table cell that this Content is part of </param>
    internal void SetTableCell(TableCell cell)
    {
      NullArgumentException.Check("cell", cell);
      _tableCell = cell;
    }

    // Back-link to the section or table cell which contains this
    private Section _section;
    private TableCell _tableCell;

  }
}
