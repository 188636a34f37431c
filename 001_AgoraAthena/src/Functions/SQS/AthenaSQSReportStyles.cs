/*
 * Named report styles with fixed integer values. The numbering is not sequential: Accounting4 is
 * 17 while Colour1 is 7, and Simple and None are negative. Any stored or exchanged value must
 * therefore keep these exact numbers, and members must not be renumbered.
 */
namespace Agora.Athena.Functions.SQS
{
    public enum AthenaSQSReportStyles
    {
        Simple = -4154,
        Classic1 = 1,
        Classic2 = 2,
        Classic3 = 3,
        Accounting1 = 4,
        Accounting2 = 5,
        Accounting3 = 6,
        Accounting4 = 17,
        Colour1 = 7,
        Colour2 = 8,
        Colour3 = 9,
        List1 = 10,
        List2 = 11,
        List3 = 12,
        ThreeDEffects1 = 13,
        ThreeDEffects2 = 14,
        None = -4142
    }
}
