// The COM tree (054, assembly FendeZo) uses members of the value structs that are internal here.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("FendeZo")]
