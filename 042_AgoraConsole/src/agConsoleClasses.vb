' Provides two console menu commands. CommandLogOnLogOff toggles log-on for the application node
' its tree node belongs to, and keeps its caption and icon in step with that application's state.
' Synchronise sets the caption and icon. It runs from the constructor, after each Execute and from
' Refresh, and LanguageChange reloads the translated captions before refreshing. CommandQuit asks
' the main form to prepare for closing and then finishes the system.
Option Strict On 
Option Explicit On 

Imports Agora.Engine

Public Class CommandLogOnLogOff
    Inherits Command

    ''' <summary>
    ''' Captions are translated once at construction, and LanguageChange must reload both fields
    ''' before Synchronise uses them.
    ''' </summary>
    Private _TextLogOn As String = oAgora.Direct.Culture.TransMes("@LOGON")
    Private _TextLogOff As String = oAgora.Direct.Culture.TransMes("@LOGOFF& &-")
    Private Const _AccessKey As Char = "L"c
    Private _ConsoleTreeItem As ConsoleTreeItem

    ''' <summary>
    ''' IsLoggedOn only sets the initial caption; later calls read the state from the console
    ''' application instead.
    ''' </summary>
    Public Sub New(ByVal IsLoggedOn As Boolean, ByVal ConsoleTreeItem As ConsoleTreeItem)
        _ConsoleTreeItem = ConsoleTreeItem
        Me.IconHashTable = LsSystem.IconHashTable

        Synchronise(IsLoggedOn)
    End Sub

    ''' <summary>
    ''' The early Return keeps the logged-on branch from falling through to the log-on caption and
    ''' icon.
    ''' </summary>
    Private Sub Synchronise(ByVal IsLoggedOn As Boolean)

        If IsLoggedOn Then
            Me.Text = oNeedle.String.AccessKeyApply(_TextLogOff, _AccessKey)
            Me.IconName = "Log Off"
            Return
        End If

        Me.Text = oAgora.Direct.Culture.TransMes(oNeedle.String.AccessKeyApply(_TextLogOn, _AccessKey))
        Me.IconName = "Log On"
    End Sub

    Public Overrides Function Execute() As Boolean
        Dim bIsLoggedOn As Boolean
        Try
            ' Determine Status
            Dim oConsoleApplication As ConsoleApplication = oConsole.ConsoleApplicationGet(CType(TreeNodeExtender.ConsoleTreeItemGet, ApplicationTreeItem).ApplicationIndex)
            Dim oCTI As ApplicationTreeItem = CType(TreeNodeExtender.ConsoleTreeItemGet, ApplicationTreeItem)

            ' Log Off
            If oConsoleApplication.IsLoggedOn Then
                ' If Logoff refuses, Execute reports False and leaves the children, the tree and
                ' the caption unchanged.
                If oCTI.Logoff(False) = False Then
                    Return False
                End If

                ' The previous children are replaced by a single collapsed "..." item bound to the
                ' same application index, and the tree is then rebuilt from the items.
                oCTI.ChildClear()

                Dim pApp As New ApplicationTreeItem("...", oConsoleApplication, oCTI.ApplicationIndex)
                pApp.IsExpanded = False
                oCTI.ChildAdd(pApp)

                oCTI.ResetExtender()
                oConsole.TreeUpdate()

                ' Log On
            Else
                ' Only a Succeeded result counts as logged on, and that decides whether the item
                ' given to the constructor is expanded.
                bIsLoggedOn = (oCTI.Logon(False, False) = ConsoleApplicationLogonResult.Succeeded)

                _ConsoleTreeItem.Expand(bIsLoggedOn, Nothing)

                _ConsoleTreeItem.Extender.Synchronise()
                _ConsoleTreeItem.Extender.UpdateConsole()
            End If

            ' The state is re-read from the application rather than taken from bIsLoggedOn, so the
            ' caption matches the real outcome of either branch.
            Synchronise(oConsoleApplication.IsLoggedOn)

            oConsole.SetSelectedNode(Me.TreeNodeExtender)

            oConsole.FormActivate()
            Return True

        Catch pException As System.Exception
            ' After an exception the function ends without a Return, so it yields the default
            ' False.
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
        End Try

    End Function

    Public Sub Refresh()
        Dim oConsoleApplication As ConsoleApplication = oConsole.ConsoleApplicationGet(CType(TreeNodeExtender.ConsoleTreeItemGet, ApplicationTreeItem).ApplicationIndex)

        Synchronise(oConsoleApplication.IsLoggedOn)
    End Sub

    Public Overrides Sub LanguageChange()
        _TextLogOn = oAgora.Direct.Culture.TransMes("@LOGON")
        _TextLogOff = oAgora.Direct.Culture.TransMes("@LOGOFF& &-")

        Refresh()
    End Sub

End Class

''' <summary>
''' Quit command; its caption is built once and is not refreshed on a language change.
''' </summary>
Public Class CommandQuit
    Inherits Command

    Private _Text As String = oAgora.Translate("@EXIT& &-")
    Private Const _AccessKey As Char = "x"c

    Public Sub New()

        Me.Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)
    End Sub
    Public Overrides Function Execute() As Boolean

        Try
            ' LsSystem.Finish runs only if FinishPrepare saved the window settings without error;
            ' Execute returns False either way.
            If LsSystem.frm.FinishPrepare Then
                LsSystem.Finish()
            End If
            Return False

        Catch pException As System.Exception
            oAgora.Debug.Warning("Unhandled Exception", pException.Message)
            Return False
        End Try


    End Function

End Class
