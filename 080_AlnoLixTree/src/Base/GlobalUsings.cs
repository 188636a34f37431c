// The files call the log facade as Log.LOG from namespace AlnoLix.Tree.
global using Log = AlnoLix.Tools.Log;
