// Stand-in for the native (C++) types of the onVision spreadsheet engine that the managed bridges
// (085) hold pointers to; the engine itself is part of the native host and is not rebuilt. The
// structs are plain unmanaged memory: the engine callback converts no formulas (the text comes back
// unchanged), as no spreadsheet engine is behind it.
using System;
using System.Runtime.InteropServices;

/// <summary>Direction of a formula conversion between the current reference style and R1C1.</summary>
public enum ESpreadsheetFormulaConversion
{
	CurrentToRc,
	RcToCurrent
}

/// <summary>The engine's callback interface (native).</summary>
[StructLayout(LayoutKind.Sequential)]
public struct IEngineCallback
{
	/// <summary>Converts the references of a formula; without an engine the formula stays as it is.</summary>
	public string ConvertFormula(string formula, ESpreadsheetFormulaConversion conversion)
	{
		return formula;
	}

	/// <summary>Whether no other drawing object of the engine holds newName; without an engine there are no drawing objects, so any name is free.</summary>
	public bool CheckObjectName(string newName, string oldName)
	{
		return true;
	}
}

/// <summary>The native callbacks of the reporting bridge (variable notifications of the host).</summary>
[StructLayout(LayoutKind.Sequential)]
public struct CMTBridgeCallbacks
{
	private IntPtr m_pHost;
}
