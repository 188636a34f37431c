Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports Agora.Needle
Imports System.Drawing

#Region "Tool Bar Button Extender and ConsoleToolBarButton"

''' <summary>
''' Extends a Standard Tool Bar Button to a Agora Console Tool Bar Button
''' and use it to interact with Command Properties; Text, Icon, Execution request.
''' </summary>
Public Class ToolBarButtonExtender
    Inherits ToolStripButton
    Implements ICommandable

    Private ToolBarItem As ConsoleToolBarButton

    ''' <summary>
    ''' Creates a new tool bar item from the ConsoleToolBarButton tool bar item
    ''' </summary>
    Public Sub New(ByVal ConsoleToolBarButton As ConsoleToolBarButton)
        ' This must be set before the icon and text are read from the command.
        ToolBarItem = ConsoleToolBarButton
        ' This image may be replaced by the icon lookup in the ConsoleToolBarButton
        ' constructor.
        If ToolBarItem.Command.Icon IsNot Nothing Then
            MyBase.Image = Me.ToolBarItem.Command.Icon.ToBitmap
        End If
        Synchronise()

    End Sub

    ''' <summary>
    ''' Handles clicks
    ''' </summary>
    Private Sub ToolBarItemExtender_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' A click goes through ConsoleToolBarButton.Click, which executes the command but does
        ' not resynchronise the text.
        ToolBarItem.Click()
    End Sub

    ''' <summary>
    ''' Updates the appearance of the tool bar item
    ''' </summary>
    Private Sub Synchronise()
        'Place the item Command text in the toolbar tooltip
        Me.Text = ToolBarItem.Command.Text
    End Sub

    ''' <summary>
    ''' Executes the command and updates the appearance of the tool bar item
    ''' </summary>
    Public Sub ExecuteCommand() Implements ICommandable.ExecuteCommand
        Me.ToolBarItem.Command.Execute()
        Synchronise()
    End Sub
End Class

''' <summary>
''' Extends the base tool bar type to a ConsoleToolBarButton by creating it from an instance 
''' of ConsoleToolBarItem and then uses the ToolBarItemExtender routines to interact with it.
''' As for Tool Bar Button and No UI Tool Bar Button,
''' the Tool Bar Item Extender here is an Interface Layer routine.
''' Note, these are not more code or duplication but rather different Xxx Extenders provide different 
''' interface concrete routines for UI or No UI implementation and a base abstract methods for the interface.
''' </summary>
Public Class ConsoleToolBarButton
    Implements IClickable

    Private _Extender As ToolBarButtonExtender
    Private _Command As Command

    ''' <summary>
    ''' Creates a new tool bar item from a command
    ''' </summary>
    Public Sub New(ByVal Command As Command)
        _Command = Command
        ' _Command is set before the extender is created because its constructor reads
        ' Command.
        _Extender = New ToolBarButtonExtender(Me)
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
            End Try

        End With

        'Add tooltip
        Extender.AutoToolTip = True
        ' Only the image is drawn. The command text appears only as the automatic tooltip
        ' taken from Text.
        Extender.DisplayStyle = ToolStripItemDisplayStyle.Image

    End Sub

    ''' <summary>
    ''' Gets the child extender tool bar item
    ''' </summary>
    Public ReadOnly Property Extender() As ToolBarButtonExtender
        Get
            Return _Extender
        End Get
    End Property

    ''' <summary>
    ''' Gets the command associated with this tool bar item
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
        ' This executes the command only. The button's text and image are not refreshed here.
        Me._Command.Execute()
    End Sub
End Class

#End Region
