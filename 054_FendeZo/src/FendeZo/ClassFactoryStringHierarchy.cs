/*
 * Declares an internal class that has only an empty constructor and holds no state.
 */
namespace FendeZo
{
    using AlnoLix.ServerAPI;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Log;

    internal class ClassFactoryStringHierarchy
    {
        protected internal ClassFactoryStringHierarchy()
        {
        }
    }
}
