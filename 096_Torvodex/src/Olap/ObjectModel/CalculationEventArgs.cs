namespace Torvodex.Olap.ObjectModel
{
    using AlnoLix.ObjectModel;

    /// <summary>
    /// Arguments used when an event relating to a calculation is called.
    /// </summary>
    public sealed class CalculationEventArgs : AddedEventArgs<ICalculation>
    {
        /// <summary>
        /// Only this assembly can raise calculation events.
        /// </summary>
        internal CalculationEventArgs(ICalculation calculation):base(calculation)
        {
        }
    }    
}
