// FendeZo, AlnoLix_ComTree60 and AlnoLix.ComTree60 are one namespace under three names (the
// files of each use the classes of the others without a using line).
global using FendeZo;
global using AlnoLix_ComTree60;
global using AlnoLix.ComTree60;

// Types of the object tree (080) that the files use without importing its namespace, whose
// classes of the same names they hold themselves.
global using DoubleValue = AlnoLix.Tree.DoubleValue;
global using EReasonType = AlnoLix.Tree.EReasonType;
global using EAuthorizationObjectType = AlnoLix.Tree.EAuthorizationObjectType;
global using EPermissionType = AlnoLix.Tree.EPermissionType;
global using ESsoPropertyDataType = AlnoLix.Tree.ESsoPropertyDataType;
global using EnumMetaIdentificationAttribute = AlnoLix.Tree.EnumMetaIdentificationAttribute;
global using PermissionXML = AlnoLix.Tree.PermissionXML;

// The log facade as the files call it (Log.LOG).
global using Log = AlnoLix.Tools.Log;
// The log ids as Root.Logout names them (they sit beside the log router).
global using LogDWCore = AlnoLix.LogAPI.LogDWCore;
