namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive
{
    enum ExecuteFlag
    {
        YES = 1,
        NO = 0
    }
}
