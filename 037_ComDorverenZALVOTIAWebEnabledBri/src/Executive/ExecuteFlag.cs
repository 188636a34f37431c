namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive
{
    enum ExecuteFlag
    {
        YES = 1,
        NO = 0,
        // The builder writes the flags under these names.
        Enable = YES,
        Disable = NO
    }
}
