Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports Agora.Needle
Imports System.Drawing
Imports System.Collections.Generic

#Region "Menu Item Combo Box Extender and ConsoleMenuBarItemComboBox"

''' <summary>
''' Extends a Standard Tool Strip Combo Box to a Agora Console Menu Bar Combo Box
''' and use it to interact with Command Properties; Text, Icon, Execution request.
''' </summary>
Public Class MenuBarItemComboBoxExtender
    Inherits ToolStripComboBox
    Implements ICommandable

    Private MenuItem As ConsoleMenuBarItemComboBox

    ''' <summary>
    ''' This is set while the selection changes in code, so a programmatic change does not
    ''' execute the command.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean
    ''' <summary>
    ''' Resizing is deferred to the next Paint after Repaint, because measuring needs the
    ''' Graphics passed to Paint.
    ''' </summary>
    Private _IsResizeRequired As Boolean

    ''' <summary>
    ''' These are the box width bounds in pixels. The drop-down itself may grow beyond the
    ''' maximum.
    ''' </summary>
    Private _WidthMinimum As Integer = 100
    Private _WidthMaximum As Integer = 200


    ''' <summary>
    ''' Creates a new Menu Bar Item
    ''' </summary>
    Public Sub New(ByVal ConsoleMenuComboBoxBarItem As ConsoleMenuBarItemComboBox)
        MenuItem = ConsoleMenuComboBoxBarItem
        Synchronise()
    End Sub

    ''' <summary>
    ''' Updates the appearance of the menu bar item
    ''' </summary>
    Private Sub Synchronise()
        'Place the item Command text in the menu bar item
        Me.Text = MenuItem.ComboBoxDetail.Text
    End Sub

    ''' <summary>
    ''' Executes the command and updates the appearance of the menu bar item
    ''' </summary>
    Public Sub ExecuteCommand() Implements ICommandable.ExecuteCommand
        Me.MenuItem.ComboBoxDetail.Execute()
        Synchronise()
    End Sub

    ''' <summary>
    ''' Handles the paint of the drop-down list
    ''' </summary>
    Private Sub MenuBarItemComboBoxExtender_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'Exit if no update required
        If Not _IsResizeRequired Then Exit Sub

        'The new maximum text width
        Dim newWidth As Integer = 0

        'The text width of the each item
        Dim textWidth As Integer
        ' This finds the pixel width of the widest item, measured in the control's font.
        For i As Integer = 0 To Items.Count - 1
            'Measure dropped list items
            textWidth = e.Graphics.MeasureString(Items.Item(i).ToString(), Font).ToSize.Width

            'If this width is the maximum, update it
            If (textWidth > newWidth) Then
                newWidth = textWidth
            End If
        Next

        'Allow for scroll bar
        textWidth = newWidth + 15

        'Set new width
        If textWidth < _WidthMinimum Then
            ' For example, a widest item of 170 plus 15 gives 185 for both widths. A widest
            ' item of 50 gives 65, which raises both widths to 100. A widest item of 250 gives
            ' 265, so the box stays at 200 while the list opens at 265.
            Me.Width = _WidthMinimum
            Me.DropDownWidth = _WidthMinimum
        ElseIf textWidth > _WidthMaximum Then
            Me.Width = _WidthMaximum
            ' The box is capped, but the list is kept wide enough to show the full text.
            Me.DropDownWidth = textWidth
        Else
            Me.Width = textWidth
            Me.DropDownWidth = textWidth
        End If

        'Clear flag
        _IsResizeRequired = False
    End Sub

    ''' <summary>
    ''' Handles index changes
    ''' </summary>
    Private Sub MenuBarItemComboBoxExtender_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
        'If ignoring events, exit
        If _IsIgnoreEvents Then Exit Sub

        'Execute command
        MenuItem.Click()
    End Sub

    ''' <summary>
    ''' Updates the selected index of the item without sending an update event
    ''' </summary>
    ''' <param name="ListIndex">Intended index</param>
    Public Sub Refresh(ByVal ListIndex As Integer)
        ' The command is not executed for a selection set through this method.
        _IsIgnoreEvents = True
        SelectedIndex = ListIndex
        _IsIgnoreEvents = False
    End Sub

    ''' <summary>
    ''' Updates the drop-down list
    ''' </summary>
    Public Sub Repaint()
        'Indicate the list needs to be resized/rewidthed
        _IsResizeRequired = True

        'Invalidate the table to force an update
        Me.Width = 1
        ' The width stays at 1 until Paint runs with the resize flag set and computes the real
        ' width.
        Me.Invalidate()
    End Sub

End Class

''' <summary>
''' Extends the base combo box type to a ConsoleMenuBarItemComboBox by creating it from a command
''' and a list, and then uses the MenuBarItemComboBoxExtender routines to interact with it.
''' As for Tool Bar Button and No UI Tool Bar Button,
''' the Menu Bar Item Combo Box Extender here is an Interface Layer routine.
''' Note, these are not more code or duplication but rather different Xxx Extenders provide different 
''' interface concrete routines for UI or No UI implementation and a base abstract methods for the interface.
''' </summary>
Public Class ConsoleMenuBarItemComboBox
    Implements IClickable

    Private _Extender As MenuBarItemComboBoxExtender
    Private _ComboBoxDetail As Command
    Private _List As List(Of String)
    Private _ImageList As New ImageList
    Private _ImageIndex As Integer


    ''' <summary>
    ''' Creates a new menu bar item from a command
    ''' </summary>
    Public Sub New(ByVal ComboBoxDetail As Command, ByVal List As List(Of String))
        _ComboBoxDetail = ComboBoxDetail
        _List = List
        ' _ComboBoxDetail is set first because the extender's constructor reads
        ' ComboBoxDetail.Text.
        _Extender = New MenuBarItemComboBoxExtender(Me)
        With _Extender
            'Add Text
            .Text = ComboBoxDetail.Text
            ' DropDownList stops free typing, so Text can only become one of the list items.
            .DropDownStyle = ComboBoxStyle.DropDownList
            ' AutoSize is off so the width set in Paint is kept.
            .AutoSize = False
            .ImageIndex = -1

            Try
                Dim Icon As Icon
                ' This uses the normal icon style, not DefaultIconStyle as the menu and
                ' toolbar items do.
                If ComboBoxDetail.IconManager Is Nothing Then
                    'Add Icon
                    Icon = LsMain.oNeedle.ResourceManager.IconGet(ComboBoxDetail.IconHashTable, ComboBoxDetail.IconName, IconManager.IconStyle.normal)
                Else
                    Icon = ComboBoxDetail.IconManager.FindIcon(IconManager.IconStyle.normal)
                End If

                If Not Icon Is Nothing Then
                    _ImageList.Images.Add(Icon)
                    .ImageIndex = _ImageList.Images.Count - 1
                End If
            Catch ex As Exception
                LsMain.oNeedle.Debug.Diagnostic("Error adding icon", ex.Message)
                SynchroniseList()
                Exit Sub
            End Try

        End With

        SynchroniseList()

    End Sub

    ''' <summary>
    ''' Gets the child extender combo box item
    ''' </summary>
    Public ReadOnly Property Extender() As MenuBarItemComboBoxExtender
        Get
            Return _Extender
        End Get
    End Property

    ''' <summary>
    ''' Gets and sets the list of items 
    ''' </summary>
    Public Property List As List(Of String)
        Get
            Return _List
        End Get
        Set(ByVal value As List(Of String))
            _List = value
            ' Assigning a new list rebuilds the items and the displayed text.
            SynchroniseList()
        End Set
    End Property

    ''' <summary>
    ''' Gets the command associated with this combo box item
    ''' </summary>
    Public ReadOnly Property ComboBoxDetail As Command
        Get
            Return _ComboBoxDetail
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
        ' The shown text is placed in Tag before Execute so the command can read the selected
        ' value.
        _ComboBoxDetail.Tag = _Extender.Text
        Me._ComboBoxDetail.Execute()
    End Sub

    ''' <summary>
    ''' Updates the drop-down list
    ''' </summary>
    Private Sub SynchroniseList()

        With _Extender
            ' A Nothing or empty list leaves no items and empty text. Otherwise the first item
            ' is shown.
            .Items.Clear()
            .Text = ""
            If _List Is Nothing Then Exit Sub
            If _List.Count = 0 Then Exit Sub
            .Items.AddRange(List.ToArray())
            .Refresh(0)
            ' This marks the box for resizing to fit the new items on the next Paint.
            .Repaint()
        End With

    End Sub

    ''' <summary>
    ''' Updates the appearance of the menu item
    ''' </summary>
    ''' <param name="ListIndex">The index of the selected list item</param>
    Public Sub Refresh(ByVal ListIndex As Integer)
        ' This changes the selection without executing the command.
        _Extender.Refresh(ListIndex)
    End Sub


End Class




#End Region
