Option Strict Off
Option Explicit On

Namespace Global.Agora.WS.Stubs.Admin

    ' The Completed delegates of the Admin proxy's events: one per operation, each with that
    ' operation's own arguments type.
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub PingCompletedEventHandler(ByVal sender As Object, ByVal e As PingCompletedEventArgs)

    ''' <summary>
    ''' The handler runs on the SynchronizationContext captured by VersionBuildAsync, and e wraps
    ''' Results with the build string at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub VersionBuildCompletedEventHandler(ByVal sender As Object, ByVal e As VersionBuildCompletedEventArgs)

    ''' <summary>
    ''' Raised only when a handler is attached at completion time. With none, the string and any
    ''' Error are dropped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub VersionFentenoBaseCompletedEventHandler(ByVal sender As Object, ByVal e As VersionFentenoBaseCompletedEventArgs)

    ''' <summary>
    ''' Reset returns no value, so plain AsyncCompletedEventArgs carries only Error, Cancelled and
    ''' UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ResetCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Sender is always the Admin instance whose HelloWorldAsync started the call, and e holds the
    ''' string at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)

    ''' <summary>
    ''' e wraps Results whose index 0 is the csDtoAdminReportList.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub AdminSessionReportGetCompletedEventHandler(ByVal sender As Object, ByVal e As AdminSessionReportGetCompletedEventArgs)

    ''' <summary>
    ''' Results carries the Boolean at 0 and the server's csSessionControl at 1. The Async form
    ''' never updates the caller's variable, so this is the only place to read it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub AdminTuneSetCompletedEventHandler(ByVal sender As Object, ByVal e As AdminTuneSetCompletedEventArgs)

    ''' <summary>
    ''' The worker maximum sits at index 0 of the Results given to the args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub AdminWorkersMaxGetCompletedEventHandler(ByVal sender As Object, ByVal e As AdminWorkersMaxGetCompletedEventArgs)

    ''' <summary>
    ''' The start Date sits at index 0. When the request fails, Error is set instead.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ServiceStartedAtCompletedEventHandler(ByVal sender As Object, ByVal e As ServiceStartedAtCompletedEventArgs)

    ''' <summary>
    ''' Raised at most once per ProductListGetAsync call, with the csDtoProductList at index 0 of
    ''' Results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub ProductListGetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductListGetCompletedEventArgs)

    ''' <summary>
    ''' Carries the csDtoUserAdminList at index 0. UserState is the object passed to
    ''' UserListGetAsync, or Nothing from the shorter overload.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserListGetCompletedEventArgs)

    ''' <summary>
    ''' e wraps Results whose index 0 is the csDtoUserAdminProductMapping.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserFindMappingCompletedEventHandler(ByVal sender As Object, ByVal e As UserFindMappingCompletedEventArgs)

    ''' <summary>
    ''' The csDtoUserAdminItem that UserFindAsync asked for is at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserFindCompletedEventHandler(ByVal sender As Object, ByVal e As UserFindCompletedEventArgs)

    ''' <summary>
    ''' Results holds the Boolean at 0 and the server's ErrorMessage at 1. The caller's own
    ''' ErrorMessage stays as sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserPasswordChangeCompletedEventHandler(ByVal sender As Object, ByVal e As UserPasswordChangeCompletedEventArgs)

    ''' <summary>
    ''' Three slots: Boolean at 0, the created csDtoUserAdminItem at 1 and ErrorMessage at 2, the
    ''' same order the blocking UserCreate reads.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserCreateCompletedEventHandler(ByVal sender As Object, ByVal e As UserCreateCompletedEventArgs)

    ''' <summary>
    ''' Same three-slot layout as UserCreate: Boolean, item, message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As UserUpdateCompletedEventArgs)

    ''' <summary>
    ''' Only the Boolean at index 0, with no message slot.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As UserDeleteCompletedEventArgs)

    ''' <summary>
    ''' UserClearLogonFor returns nothing, so the args are plain. Check Error to learn whether it
    ''' failed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserClearLogonForCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Also plain args, since UserClearLogon has no result to carry.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserClearLogonCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Plain args again. The only sign of success is Error being Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserClearLogonAllCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' The String array is at index 0 of Results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserAllocationListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserAllocationListGetCompletedEventArgs)

    ''' <summary>
    ''' Boolean at 0 and the server's String array at 1. The list passed to
    ''' UserAllocationListSetAsync is not reassigned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserAllocationListSetCompletedEventHandler(ByVal sender As Object, ByVal e As UserAllocationListSetCompletedEventArgs)

    ''' <summary>
    ''' The Boolean at index 0 is the only result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserAllocationAdjustCompletedEventHandler(ByVal sender As Object, ByVal e As UserAllocationAdjustCompletedEventArgs)

    ''' <summary>
    ''' Raised on the context that called UserProfileListGetAsync, with the list at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserProfileListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserProfileListGetCompletedEventArgs)

    ''' <summary>
    ''' The profile found by Code is at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserProfileFindCompletedEventHandler(ByVal sender As Object, ByVal e As UserProfileFindCompletedEventArgs)

    ''' <summary>
    ''' Boolean, returned csDtoUserProfileItem and ErrorMessage at 0, 1 and 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserProfileCreateCompletedEventHandler(ByVal sender As Object, ByVal e As UserProfileCreateCompletedEventArgs)

    ''' <summary>
    ''' Same layout as UserProfileCreate, in the order the blocking UserProfileUpdate reads.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserProfileUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As UserProfileUpdateCompletedEventArgs)

    ''' <summary>
    ''' Two slots, Boolean at 0 and ErrorMessage at 1, where UserDelete's args have only the first.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserProfileDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As UserProfileDeleteCompletedEventArgs)

    ''' <summary>
    ''' The csDtoUserRemoteSecItem found by Code is at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserRemoteSecurityFindCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityFindCompletedEventArgs)

    ''' <summary>
    ''' The remote security list is at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserRemoteSecurityListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityListGetCompletedEventArgs)

    ''' <summary>
    ''' Boolean, entry and ErrorMessage at 0, 1 and 2. The entry passed to the Async call stays
    ''' unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserRemoteSecurityCreateCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityCreateCompletedEventArgs)

    ''' <summary>
    ''' Same three-slot layout as the create.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserRemoteSecurityUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityUpdateCompletedEventArgs)

    ''' <summary>
    ''' Boolean only, at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserRemoteSecurityDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityDeleteCompletedEventArgs)

    ''' <summary>
    ''' The csDtoUserRemoteSecGroupItem is at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserRemoteSecurityGroupFindCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityGroupFindCompletedEventArgs)

    ''' <summary>
    ''' The group list is at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserRemoteSecurityGroupListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityGroupListGetCompletedEventArgs)

    ''' <summary>
    ''' Boolean, group and ErrorMessage at 0, 1 and 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserRemoteSecurityGroupCreateCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityGroupCreateCompletedEventArgs)

    ''' <summary>
    ''' Same layout as the group create.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserRemoteSecurityGroupUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityGroupUpdateCompletedEventArgs)

    ''' <summary>
    ''' Only the Boolean, at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub UserRemoteSecurityGroupDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityGroupDeleteCompletedEventArgs)

    ''' <summary>
    ''' The view found by Code is at index 0. The bit position lookup has its own delegate below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub SecurityViewFindByCodeCompletedEventHandler(ByVal sender As Object, ByVal e As SecurityViewFindByCodeCompletedEventArgs)

    ''' <summary>
    ''' Same csDtoSecurityViewItem at index 0, reached by a Short bit position instead of Code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub SecurityViewFindByBitPositionCompletedEventHandler(ByVal sender As Object, ByVal e As SecurityViewFindByBitPositionCompletedEventArgs)

    ''' <summary>
    ''' The csDtoSecurityViewList is at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub SecurityViewListGetCompletedEventHandler(ByVal sender As Object, ByVal e As SecurityViewListGetCompletedEventArgs)

    ''' <summary>
    ''' Boolean at index 0, with no message slot.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub SecurityViewDeleteByCodeCompletedEventHandler(ByVal sender As Object, ByVal e As SecurityViewDeleteByCodeCompletedEventArgs)

    ''' <summary>
    ''' Boolean at index 0, like the delete by Code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub SecurityViewDeleteByBitPositionCompletedEventHandler(ByVal sender As Object, ByVal e As SecurityViewDeleteByBitPositionCompletedEventArgs)

    ''' <summary>
    ''' Boolean, view and ErrorMessage at 0, 1 and 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub SecurityViewCreateCompletedEventHandler(ByVal sender As Object, ByVal e As SecurityViewCreateCompletedEventArgs)

    ''' <summary>
    ''' Same layout as SecurityViewCreate. The handler runs only if it is attached when the call
    ''' completes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")> _
    Public Delegate Sub SecurityViewUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As SecurityViewUpdateCompletedEventArgs)

End Namespace
