// Stand-in for Xceed.FileSystem's Licenser: the library's own licence key, which the stand-in keeps
// and does not check (the program's own licence checks are elsewhere and stay in force).
namespace Xceed.FileSystem
{
    public static class Licenser
    {
        public static string LicenseKey { get; set; } = "";
    }
}
