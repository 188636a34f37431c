// The type library's dialog and drawing-object interfaces stand in the bridaLor namespace, the objects they
// return in the onVision namespace; each side names the other's types unqualified.
global using Torvodex.bridaLor.InteropSpreadsheet;
global using Torvodex.onVision.InteropSpreadsheet;
