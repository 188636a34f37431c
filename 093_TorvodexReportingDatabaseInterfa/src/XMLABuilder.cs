/*
 * Builds the text of an XMLA WriteCells command that writes a value or note back to a cube. A
 * caller sets the write-only properties, may call FillWritebackCommand to choose the allocation
 * mode and target cell, then reads XMLACommand. These all share the same private fields, which
 * only Reset clears between commands. The constructor calls Reset, so a new builder starts with no
 * cube, members, value or note, and six decimal places. Every string value placed in the XML goes
 * through SecurityElement.Escape.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Security;

namespace Torvodex.Reporting.DatabaseInterfaces
{
	/// <summary>
	/// Klasa tworzy polecenie XMLA dla operacji zapisu do MSAS
	/// </summary>
    public class XMLABuilder
    {
		/// <summary>
		/// Cube
		/// </summary>
		public String Cube
        {
            // Required: FillWritebackCommand refuses a null or empty cube, and XMLACommand returns
            // null while it is null.
            set
            {
                cube = value;
            }
        }

		/// <summary>
		/// SlicerMembers
		/// </summary>
        public IList<String> SlicerMembers
        {
            set
            {
                // The list reference is stored as is; FillWritebackCommand replaces it with its
                // destination cell.
                slicerMembers = value;
            }
        }

		/// <summary>
		/// CellMembers
		/// </summary>
        public IList<String> CellMembers
        {
            set
            {
                // Rendered as Member elements inside Cell; only this setter fills it.
                cellMembers = value;
            }
        }

		/// <summary>
		/// SourceMembers
		/// </summary>
        public IList<String> SourceMembers
        {
            set
            {
                // Emitted only inside SplashingOptions, so it is ignored when no allocation mode
                // is set; the two external weighted modes of FillWritebackCommand overwrite it
                // with a copy of the source tuple.
                sourceMembers = value;
            }
        }

		/// <summary>
		/// Value
		/// </summary>
        public String Value
        {
            set
            {
                val = value;
            }
        }

		/// <summary>
		/// Note
		/// </summary>
        public String Note
        {
            set
            {
                note = value;
            }
        }

		/// <summary>
		/// ValueDelete
		/// </summary>
        public bool ValueDelete
        {
            set
            {
                // When true the Value element becomes a delete action and any value text is left
                // out.
                valueDelete = value;
            }
        }

		/// <summary>
		/// NoteDelete
		/// </summary>
        public bool NoteDelete
        {
            set
            {
                // The same rule applies to Note: delete wins over any note text.
                noteDelete = value;
            }
        }

		/// <summary>
		/// AllocationMode
		/// </summary>
        public String AllocationMode
        {
            set
            {
                // A null or empty mode drops the SplashingOptions element and everything inside
                // it.
                allocationMode = value;
            }
        }

		/// <summary>
		/// DecimalPlaces
		/// </summary>
        public int DecimalPlaces
        {
            set
            {
                // Written only as an attribute of SplashingOptions when a mode is set.
                decimalPlaces = value;
            }
        }

		/// <summary>
		/// DoNotDeleteOnZero
		/// </summary>
        public bool? DoNotDeleteOnZero
        {
            set
            {
                // Null leaves the DoNotDeleteOnZero attribute out; true or false is written in
                // lower case.
                doNotDeleteOnZero = value;
            }
        }

		/// <summary>
		/// ForceSplashingOptions
		/// </summary>
        public bool ForceSplashingOptions
        {
            set
            {
                // Takes effect only when no allocation mode is set, producing an empty
                // SplashingOptions element.
                forceSplashingOptions = value;
            }
        }

        /// <summary>
		/// Konstruktor
        /// </summary>
        public XMLABuilder()
        {
            Reset();
        }

		/// <summary>
		/// Uzupełnia polecenie XMLA.
		/// </summary>
		/// <param name="distribution">rodzaj dystrybucji</param>
		/// <param name="destinationCell">komórka docelowa</param>
		/// <param name="sourceTuple">krotka komórek żródłowych</param>
		/// <param name="newValue">wartość nowa</param>
		/// <returns>Wynik operacji</returns>
        public bool FillWritebackCommand(WritecellsDistribution distribution, IList<String> destinationCell, IList<String> sourceTuple, Object newValue)
        {
            // Both checks run before any field is touched, so a false result here leaves the
            // builder unchanged.
            if (destinationCell == null || destinationCell.Count == 0)
            {
                return false;
            }
            if (cube == null || cube.Length == 0)
            {
                return false;
            }
            // The value is stored before the mode is checked, so an unknown distribution returns
            // false with val already replaced; a null newValue throws NullReferenceException here.
            val = newValue.ToString();

            switch (distribution)
            {
                case WritecellsDistribution.Equal:
                    allocationMode = "Equal";
                    break;
                case WritecellsDistribution.Weighted:
                    allocationMode = "Weighted";
                    break;
                case WritecellsDistribution.Absolute:
                    allocationMode = "Absolute Distribution";
                    break;
                case WritecellsDistribution.ExternalWeighted:
                    allocationMode = "External Weighted";
                    // A fresh list is filled from the source tuple, so later changes to the
                    // caller's tuple do not reach the command; a null tuple throws here.
                    sourceMembers = new List<String>();
                    foreach (String member in sourceTuple)
                    {
                        sourceMembers.Add(member);
                    }
                    break;
                case WritecellsDistribution.ExternalWeightedBasic:
                    allocationMode = "External Weighted Basic";
                    sourceMembers = new List<String>();
                    foreach (String member in sourceTuple)
                    {
                        sourceMembers.Add(member);
                    }
                    break;
                case WritecellsDistribution.NoDistribution:
                    // An empty mode makes XMLACommand leave out SplashingOptions unless
                    // ForceSplashingOptions is set.
                    allocationMode = "";
                    break;
                default:
                    return false;
            }

            // The destination cell becomes the Slicer, and the caller's list is kept by reference
            // rather than copied.
            slicerMembers = destinationCell;
            return true;
        }

		/// <summary>
		/// Zwraca polecenie XMLA bazując na ustawionych parametrach
		/// </summary>
        public String XMLACommand
        {
            get
            {
                if (cube == null)
                {
                    return null;
                }

                StringBuilder sb = new StringBuilder();
                sb.Append("<WriteCells>");
                sb.Append("<Cube>");
                sb.Append(SecurityElement.Escape(cube));
                sb.Append("</Cube>");
                // Example: cube Sales, slicer [Region].[North], mode Equal, value 10 gives
                // <WriteCells><Cube>Sales</Cube><Slicer><Member>[Region].[North]</Member></Slicer><SplashingOptions
                // AllocationMode="Equal"
                // DecimalPlaces="6"></SplashingOptions><Cell><Value>10</Value></Cell></WriteCells>.
                if (slicerMembers != null && slicerMembers.Count > 0)
                {
                    sb.Append("<Slicer>");
                    sb.Append(GetMembers(slicerMembers));
                    sb.Append("</Slicer>");
                }
                if (allocationMode != null && allocationMode.Length > 0)
                {
                    sb.Append("<SplashingOptions AllocationMode=\"");
                    sb.Append(SecurityElement.Escape(allocationMode));
                    sb.Append("\" DecimalPlaces=\"");
                    sb.Append(decimalPlaces);
                    sb.Append("\"");
                    if (doNotDeleteOnZero.HasValue)
                    {
                        sb.Append(" DoNotDeleteOnZero=\"");
                        sb.Append(doNotDeleteOnZero.Value ? "true" : "false");
                        sb.Append("\"");
                    }
                    sb.Append(">");
                    if (sourceMembers != null && sourceMembers.Count > 0)
                    {
                        sb.Append(GetMembers(sourceMembers));
                    }
                    sb.Append("</SplashingOptions>");
                }
                else if (forceSplashingOptions)
                {
                    sb.Append("<SplashingOptions />");
                }
                sb.Append("<Cell>");

                if (cellMembers != null && cellMembers.Count > 0)
                {
                    sb.Append(GetMembers(cellMembers));
                }
                // A delete request takes precedence over a value; with neither, no Value element
                // is written and Cell may end up empty.
                if (val != null || valueDelete)
                {
                    if (valueDelete)
                    {
                        sb.Append("<Value action=\"delete\"/>");
                    }
                    else
                    {
                        sb.Append("<Value>");
                        sb.Append(SecurityElement.Escape(val));
                        sb.Append("</Value>");
                    }
                }
                if (note != null || noteDelete)
                {
                    if (noteDelete)
                    {
                        sb.Append("<Note action=\"delete\"/>");
                    }
                    else
                    {
                        sb.Append("<Note>");
                        sb.Append(SecurityElement.Escape(note));
                        sb.Append("</Note>");
                    }
                }
                sb.Append("</Cell>");
                sb.Append("</WriteCells>");

                return sb.ToString();
            }
        }

		/// <summary>
		/// Sklada komendy writeback dla pojedynczej zapisywanej wartości lub komentarza
		/// </summary>
		/// <param name="members">lsta nazw elementów wskazujących zapisywaną wartość</param>
		/// <returns>Fragment komendy writeback</returns>
		private string GetMembers(IList<string> members)
		{
			// Each name becomes one escaped Member element in list order; an empty list yields an
			// empty string.
			var sb = new StringBuilder();
			foreach (var member in members)
			{
				sb.Append("<Member>");
				sb.Append(SecurityElement.Escape(member));
				sb.Append("</Member>");
			}

			return sb.ToString();
		}

		/// <summary>
		/// Reset atrybutów do nowego polecenia
		/// </summary>
        public void Reset()
        {
            // FillWritebackCommand and the setters overwrite only some fields, so without Reset
            // cell members, notes or delete flags from the previous command carry into the next.
            cube = null;
            slicerMembers = null;
            cellMembers = null;
            sourceMembers = null;
            val = null;
            note = null;
            valueDelete = false;
            noteDelete = false;
            allocationMode = null;
            decimalPlaces = 6;
            doNotDeleteOnZero = null;
            forceSplashingOptions = false;
        }

		private string cube;
		private IList<string> slicerMembers;
		private IList<string> cellMembers;
		private IList<string> sourceMembers;
		private string val;
		private string note;
		private bool valueDelete;
		private bool noteDelete;
		private string allocationMode;
		private int decimalPlaces;
		private bool? doNotDeleteOnZero;
		private bool forceSplashingOptions;
    }
}
