// Interfaces of the onVision spreadsheet control's type library that the interop in this part names
// but does not hold (the COM server itself is not here). Only the members that the program calls are
// declared; the coclass interfaces join an I-interface with its coclass as tlbimp does.
namespace Torvodex.onVision.InteropSpreadsheet
{
	/// <summary>Shift/Ctrl/Alt state of a key event.</summary>
	public enum ModifierKey : short { None = 0, Shift = 1, Ctrl = 2, Alt = 4 }

	public interface Action : IAction
	{ }

	public interface ActionParameter
	{ }

	public interface Actions : IActions
	{ }

	public interface ActiveXControl : IActiveXControl
	{ }

	public interface ActiveXControls : IActiveXControls
	{ }

	/// <summary>The OLAP side of the control: report load/save, view/design mode, calculation.</summary>
	public interface IAdaptOlap
	{
		bool CalcManually { get; set; }
		bool GetAutoExecuteReport();
		void SetAutoExecuteReport(bool value);
		bool IsInViewMode();
		int ChangeMode();
		bool IsModified();
		void SetModified(bool modified);
		bool LoadReportFromRepository(int listManager, string reportID, string uniqueName);
		bool SaveReport(int asLibraryReport, ref bool canceled);
		void SetOlapParams(bool calculateActionConditions, bool calculated, bool observationsOnly, bool immediateWriteback, int writebackBehavior);
	}

	public interface AdaptOlap : IAdaptOlap
	{ }

	/// <summary>A worksheet of the control.</summary>
	public interface IWorksheet
	{
		IPageSetup PageSetup { get; }
		int Print();
		int PrintPreview();
		/// <summary>The calculated report of the sheet as XML.</summary>
		object GetReportXml();
	}

	public interface Worksheet : IWorksheet
	{ }

	public interface Arc
	{ }

	public interface Arcs
	{ }

	public interface ButtonObject
	{ }

	public interface ChartObject
	{ }

	public interface ChartObjects : IChartObjects
	{ }

	public interface DialogAutoFill : IDialogAutoFill
	{ }

	public interface DialogAutoFormat : IDialogAutoFormat
	{ }

	public interface DialogCells : IDialogCells
	{ }

	public interface DialogColumns : IDialogColumns
	{ }

	public interface DialogDeleteCells : IDialogDeleteCells
	{ }

	public interface DialogDeleteContents : IDialogDeleteContents
	{ }

	public interface DialogDrawingObjects : IDialogDrawingObjects
	{ }

	public interface DialogInsertCells : IDialogInsertCells
	{ }

	public interface DialogInsertFunction : IDialogInsertFunction
	{ }

	public interface DialogInsertNote : IDialogInsertNote
	{ }

	public interface DialogRows : IDialogRows
	{ }

	public interface DialogSheet : IDialogSheet
	{ }

	public interface DialogZoom : IDialogZoom
	{ }

	public interface DrawObject : IDrawObject
	{ }

	public interface DrawObjects : IDrawObjects
	{ }

	public interface DrawingObjects
	{ }

	public interface EditorPicture
	{ }

	public interface EditorPictures
	{ }

	public interface GroupObject
	{ }

	public interface GroupObjects
	{ }

	public interface IAction
	{ }

	public interface IActions
	{ }

	public interface IActiveXControl
	{ }

	public interface IActiveXControls
	{ }

	public interface IAdapt
	{ }

	public interface IAdaptEvents_Event
	{ }

	public interface Lines
	{ }

	public interface Oval
	{ }

	public interface Ovals
	{ }

	public interface Pane
	{ }

	public interface Panes
	{ }

	public interface Polygon
	{ }

	public interface Polygons
	{ }

	public interface Range
	{ }

	public interface Rectangles
	{ }

	public interface Spreadsheet : IAdapt
	{ }

	public interface Styles
	{ }

	public interface TextBoxes
	{ }

	/// <summary>Kind of a drawing object on a worksheet.</summary>
	public enum WorksheetObject { Arc, Button, Chart, Picture, Line, Oval, Polygon, Rectangle, TextBox, Group, ActiveXControl }

}
