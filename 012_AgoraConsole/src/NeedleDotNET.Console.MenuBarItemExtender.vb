Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports Agora.Needle
Imports System.Drawing

#Region "Menu Item Extender and ConsoleMenuBarItem"

''' <summary>
''' Extends a Standard Menu Item to a Agora Console Menu Bar Item
''' and use it to interact with Command Properties; Text, Icon, Execution request.
''' </summary>
Public Class MenuBarItemExtender
    Inherits ToolStripMenuItem
    Implements ICommandable

    Private MenuItem As ConsoleMenuBarItem

    ''' <summary>
    ''' Creates a new Menu Bar Item
    ''' </summary>
    Public Sub New(ByVal ConsoleMenuBarItem As ConsoleMenuBarItem)
        ' This must be set before the icon and text are read from the command.
        MenuItem = ConsoleMenuBarItem

        ' This image may be replaced by the icon lookup in the ConsoleMenuBarItem constructor.
        If MenuItem.Command.Icon IsNot Nothing Then
            MyBase.Image = Me.MenuItem.Command.Icon.ToBitmap
        End If
        Synchronise()
    End Sub

    ''' <summary>
    ''' Handles clicks
    ''' </summary>
    Private Sub MenuItemExtender_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' A click goes through ConsoleMenuBarItem.Click, which executes the command but does
        ' not resynchronise the text, unlike ExecuteCommand.
        MenuItem.Click()
    End Sub

    ''' <summary>
    ''' Updates the appearance of the menu bar item
    ''' </summary>
    Private Sub Synchronise()
        'Place the item Command text in the menu bar item
        Me.Text = MenuItem.Command.Text
    End Sub

    ''' <summary>
    ''' Executes the command and updates the appearance of the menu bar item
    ''' </summary>
    Public Sub ExecuteCommand() Implements ICommandable.ExecuteCommand
        Me.MenuItem.Command.Execute()
        Synchronise()
    End Sub
End Class

''' <summary>
''' Extends the base menu item type to a ConsoleMenuBarItem by creating it from a command
''' and then uses the MenuBarItemExtender routines to interact with it.
''' As for Tool Bar Button and No UI Tool Bar Button,
''' the Menu Bar Item Extender here is an Interface Layer routine.
''' Note, these are not more code or duplication but rather different Xxx Extenders provide different 
''' interface concrete routines for UI or No UI implementation and a base abstract methods for the interface.
''' </summary>
Public Class ConsoleMenuBarItem
    Implements IClickable

    Private _Extender As MenuBarItemExtender
    Private _Command As Command


    ''' <summary>
    ''' Creates a new menu bar item from a command
    ''' </summary>
    Public Sub New(ByVal Command As Command)
        _Command = Command
        ' _Command is set before the extender is created because its constructor reads
        ' Command.
        _Extender = New MenuBarItemExtender(Me)
        With _Extender
            'Add Text
            .Text = Command.Text
            ' Setting -1 means no image list entry is used. Any image comes only from the
            ' Image property.
            .ImageIndex = -1
            Try
                Dim Icon As Icon
                ' An IconManager takes priority. Without one, the icon is looked up by hash
                ' table and name.
                If Command.IconManager Is Nothing Then
                    'Add Icon
                    Icon = LsMain.oNeedle.ResourceManager.IconGet(Command.IconHashTable, Command.IconName, LsMain.oNeedle.DefaultIconStyle)
                Else
                    Icon = Command.IconManager.FindIcon(LsMain.oNeedle.DefaultIconStyle)
                End If

                If Not Icon Is Nothing Then
                    ' A found icon overrides any image the extender took from Command.Icon.
                    .Image = Icon.ToBitmap
                End If
            Catch ex As Exception
                LsMain.oNeedle.Debug.Diagnostic("Error adding icon", ex.Message)
                Exit Sub
            End Try

        End With

    End Sub

    ''' <summary>
    ''' Gets the child extender menu bar item
    ''' </summary>
    Public ReadOnly Property Extender() As MenuBarItemExtender
        Get
            Return _Extender
        End Get
    End Property

    ''' <summary>
    ''' Gets the command associated with this menu bar item
    ''' </summary>
    Public ReadOnly Property Command As Command
        Get
            Return _Command
        End Get
    End Property

    ''' <summary>
    ''' Handles clicks.
    ''' This acts 
    ''' 1. As an event routine. That is, it runs automatically when button or normal item clicked.
    ''' 2. As a manual event router. That is, it is run manually when a custom or specialist property
    '''    button is clicked. It is up to the vision2Tab or THAT application to disable this routine
    '''    and route the click to this routine in a custom approach.
    ''' </summary>
    Public Sub Click() Implements Needle.IClickable.Click
        ' This executes the command only. Text and image are not refreshed here.
        Me._Command.Execute()
    End Sub
End Class



#End Region
