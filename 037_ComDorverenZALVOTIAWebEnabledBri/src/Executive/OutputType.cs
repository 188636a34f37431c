/*
 * Numbers four output kinds from one, so zero has no name.
 */
namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive
{
    enum OutputType
    {
        WORKSHEET = 1,
        DOCUMENT = 2,
        CUBE = 3,
        CHART = 4
    }
}
