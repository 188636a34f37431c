Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports Agora.Needle
Imports System.Drawing

#Region "List view Extender and ConsoleListViewItem"

''' <summary>
''' Extends a Standard List View Item to a Agora Console List View Item
''' and use it to interact with Command Properties; Text, Execution request.
''' </summary>
Public Class ListViewItemExtender
    Inherits ListViewItem
    Implements ICommandable

    Private _ConsoleListViewItem As ConsoleListViewItem

    ''' <summary>
    ''' Create a List View Item from this ConsoleListViewItem
    ''' </summary>
    Public Sub New(ByVal Item As ConsoleListViewItem)
        ' This must be assigned before Synchronise, which reads the command through it.
        _ConsoleListViewItem = Item
        Synchronise()
    End Sub

    ''' <summary>
    ''' Get the Console List View Item
    ''' </summary>
    Public ReadOnly Property ConsoleListViewItem() As ConsoleListViewItem
        Get
            Return _ConsoleListViewItem
        End Get
    End Property

    ''' <summary>
    ''' Update List View Item properties
    ''' </summary>
    Private Sub Synchronise()
        ' Unlike the menu and toolbar extenders, the command text is passed through
        ' AccessKeyRemove before it is displayed.
        Me.Text = LsMain.oNeedle.String.AccessKeyRemove(_ConsoleListViewItem.Command.Text)
    End Sub

    ''' <summary>
    ''' Execute Command and update List View Item
    ''' </summary>
    Public Sub ExecuteCommand() Implements ICommandable.ExecuteCommand
        _ConsoleListViewItem.Command.Execute()
        ' The text is resynchronised after execution, so any text change the command makes is
        ' shown.
        Synchronise()
    End Sub
End Class

''' <summary>
''' Extends the base list view item type to a ConsoleListViewItem by creating it from a command
''' and then uses the ListViewItemExtender routines to interact with it.
''' As for Tool Bar Button and No UI Tool Bar Button,
''' the List View Item Extender here is an Interface Layer routine.
''' Note, these are not more code or duplication but rather different Xxx Extenders provide different 
''' interface concrete routines for UI or No UI implementation and a base abstract methods for the interface.
''' </summary>
Public Class ConsoleListViewItem

    Private _Extender As ListViewItemExtender
    Private _Command As Command

    ''' <summary>
    ''' Creates a new list view item
    ''' </summary>
    Public Sub New(ByVal Command As Command)
        _Command = Command
        ' _Command is set first because the extender's constructor reads Command straight
        ' away.
        _Extender = New ListViewItemExtender(Me)
    End Sub

    ''' <summary>
    ''' Gets the embedded List View Item 
    ''' </summary>
    Public ReadOnly Property Extender() As ListViewItemExtender
        Get
            Return _Extender
        End Get
    End Property

    ''' <summary>
    ''' Gets the command associated with this list view item
    ''' </summary>
    Public ReadOnly Property Command As Command
        Get
            Return _Command
        End Get
    End Property
End Class

#End Region
