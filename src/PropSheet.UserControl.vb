' Shows a collection of BProp items as rows of a virtual grid and lets the user edit them in
' place. Refresh rebuilds the backing mArray from mProps and stores each row's property name in an
' extra column, so every handler turns the grid's Bookmark back into its BProp with mProps.Item.
' Edits, button dialogs, check toggles and expand/collapse all go through ChangeProperty or
' PropertyClick, so the host can veto a change or react to it. Redraws are queued with BeginInvoke
' into PropGrid_PostEvent so they run after the current grid event returns. Date and time cells
' get typing help from the DF_ routines, which share the mdf_ fields between the key-press and
' change handlers.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Partial Public Class PropSheet
    Inherits System.Windows.Forms.UserControl

    Public Event ImageListChange()
    Public Event LockedChange()
    Public Event BackColorChange()
    Public Event EnabledChange()
    Public Event AllowAddNewChange()
    Public Event BeforeColUpdate(ByVal Sender As Object, ByVal e As BeforeColUpdateEventArgs)
    Public Event BeforeColEdit(ByVal Sender As Object, ByVal e As BeforeColEditEventArgs)
    Public Event ButtonClick(ByVal Sender As Object, ByVal e As ButtonClickEventArgs)
    Public Event Change(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event EditMemo(ByVal Sender As Object, ByVal e As EditMemoEventArgs)
    Public Event ReadProperty(ByVal Sender As Object, ByVal e As ReadPropertyEventArgs)
    ''' <summary>
    ''' Raised before a new value is stored. Setting Cancel on its arguments keeps the old value,
    ''' and several handlers then post a Refresh so the grid shows that old value again.
    ''' </summary>
    Public Event ChangeProperty(ByVal Sender As Object, ByVal e As ChangePropertyEventArgs)
    ''' <summary>
    ''' Raised when the current row moves to a different property, and when a group is expanded or
    ''' collapsed by mouse or keyboard.
    ''' </summary>
    Public Event PropertyClick(ByVal Sender As Object, ByVal e As PropertyClickEventArgs)

    ''' <summary>
    ''' Signature passed to BeginInvoke with a message id. The work then runs in PropGrid_PostEvent
    ''' once the current event handler has returned.
    ''' </summary>
    Public Delegate Sub PostEventDelegate(ByVal msgId As Integer)

    ''' <summary>
    ''' Indexes shared by PropGrid and mArray. Init adds grid columns only for 0 to 3, so ePropName
    ''' lives only in mArray and holds the property's Name, the key every handler uses to find the
    ''' row's BProp in mProps.
    ''' </summary>
    Private Enum eColumns As Integer
        eExpand = 0
        eCheck = 1
        eName = 2
        eValue = 3
        ePropName = 4
    End Enum

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Init runs after InitializeComponent and adds its styles and columns to PropGrid.
        Init()
    End Sub

    ''' <summary>
    ''' Created in Init only at run time, so at design time it stays Nothing. Callers reach it
    ''' through Properties, fill it, and then call Refresh to show it.
    ''' </summary>
    Private WithEvents mProps As BProps
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property ColIndex() As Integer
        Get
            ' Passes straight through to the grid's current column, numbered as in eColumns.
            Return PropGrid.Col
        End Get
        Set(ByVal Value As Integer)
            PropGrid.Col = Value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property CheckBoxColumn() As Boolean
        Get
            CheckBoxColumn = bCheckBoxColumn
        End Get
        Set(ByVal Value As Boolean)
            ' If the check column does not exist yet, the error is ignored and only the flag is
            ' kept.
            On Error Resume Next

            bCheckBoxColumn = Value

            ' Init creates the check column hidden, and this setter is what shows it.
            PropGrid.Columns(eColumns.eCheck).Visible = bCheckBoxColumn
        End Set
    End Property


    Public Property XPStyle() As Boolean
        Get
            XPStyle = bXPStyle
        End Get
        Set(ByVal Value As Boolean)
            bXPStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' Backing store the grid reads its cells from: row R, column eColumns. Refresh rebuilds it, so
    ''' rows line up with mProps only through the ePropName column, not by position.
    ''' </summary>
    Private mArray As Mellaria.SAF.SAFGrid.SGXArray
    ''' <summary>
    ''' When True, group rows and the expand column are shown and the items of collapsed groups are
    ''' left out.
    ''' </summary>
    Private mGrouped As Boolean
    ''' <summary>
    ''' Grid row under the pointer at MouseDown, recorded only in grouped mode. MouseUp acts only
    ''' when it releases on the same row, and KeyPress resets it to -1.
    ''' </summary>
    Private mMouseRow As Int32
    ''' <summary>
    ''' The property last reported by RowColChange through PropertyClick, so moving between columns
    ''' of one row does not raise the event again.
    ''' </summary>
    Private lastProp As BProp
    ''' <summary>
    ''' Message ids for PropGrid_PostEvent. MSG_REFRESH reloads the grid data and keeps the current
    ''' column, while MSG_ME_REFRESH runs the full Refresh.
    ''' </summary>
    Const MSG_REFRESH As Integer = 7
    Const MSG_ME_REFRESH As Integer = 9
    Dim bXPStyle As Boolean

    Public ReadOnly Property Properties() As BProps
        Get
            Properties = mProps
        End Get
    End Property
    Public Property Enabled() As Boolean
        Get
            Enabled = PropGrid.Enabled
        End Get
        Set(ByVal Value As Boolean)
            PropGrid.Enabled = Value
            ' EnabledChange is raised on every set, even when the value stays the same.
            RaiseEvent EnabledChange()
        End Set
    End Property
    Public ReadOnly Property AddNewMode() As Mellaria.SAF.SAFGrid.SGridAddNewModeConstants
        Get
            AddNewMode = PropGrid.AddNewMode
        End Get
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property Locked() As Boolean
        Get
            On Error Resume Next
            ' Locked is the inverse of the grid's AllowUpdate. This whole-grid lock is separate
            ' from each BProp's own Locked flag.
            Locked = Not PropGrid.AllowUpdate
        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next
            PropGrid.AllowUpdate = Not Value
            ' LockedChange is raised on every set, even when the value stays the same.
            RaiseEvent LockedChange()
        End Set
    End Property
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Grouped() As Boolean
        Get
            Grouped = mGrouped
        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next
            ' Only a real change rebuilds the rows, because Refresh repopulates all of mArray.
            If Value <> mGrouped Then
                mGrouped = Value
                Refresh()
            End If
        End Set
    End Property
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedItem() As BProp
        Get
            On Error Resume Next
            ' Reads the name stored in the current row and looks it up in mProps. With no current
            ' row the error is skipped and the getter returns Nothing.
            SelectedItem = mProps.Item(mArray.Value(PropGrid.Bookmark, eColumns.ePropName))
        End Get
        Set(ByVal Value As BProp)
            On Error Resume Next
            If Value Is Nothing Then Exit Property

            Dim R As Integer
            ' Linear scan of the rows currently shown, matched by Name. A property with no row,
            ' because it is not Visible or its group is collapsed, leaves the selection unchanged.
            For R = 0 To mArray.UpperBound(1)
                ' Rows with no stored name are skipped before the lookup.
                If mArray.Value(R, eColumns.ePropName) Is Nothing Then Continue For

                If mProps.Item(mArray.Value(R, eColumns.ePropName)).Name = Value.Name Then
                    PropGrid.Bookmark = R
                    ' Selecting a group also scrolls it to the top of the view, so its items
                    ' appear below it.
                    If mProps.Item(mArray.Value(R, eColumns.ePropName)).PType = BProp.enuPropTypes.eptGroup Then
                        If PropGrid.CurrentCell IsNot Nothing Then
                            PropGrid.FirstDisplayedScrollingRowIndex = PropGrid.CurrentCell.RowIndex
                        End If
                    End If
                    Exit For
                End If
            Next
        End Set
    End Property



    ''' <summary>
    ''' After a committed edit, the check cell is reset from the property's Checked, so it shows
    ''' what BeforeColUpdate actually stored. The row is then refetched from mArray.
    ''' </summary>
    Private Sub PropGrid_AfterColUpdate(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles PropGrid.AfterColUpdate
        With mProps.Item(mArray.Value(PropGrid.Bookmark, eColumns.ePropName))
            If eventArgs.ColumnIndex = eColumns.eCheck Then
                PropGrid.SColumns(eventArgs.ColumnIndex).Value = .Checked
            End If
        End With
        PropGrid.RefetchRow(Nothing)
    End Sub


    ''' <summary>
    ''' Runs per value cell because Init turns FetchStyle on for the value column. Editable
    ''' non-group cells with no value get the Locked style. Colour properties paint the background
    ''' with the OLE colour, or with DefaultValue when unset; for example, 255 shows red, since OLE
    ''' colours keep red in the low byte.
    ''' </summary>
    Private Sub PropGrid_FetchCellStyle(ByVal sender As Object, ByVal e As Mellaria.SAF.SAFGrid.SGFetchStyleEventArgs) Handles PropGrid.FetchCellStyle
        Dim myProp As BProp

        On Error Resume Next

        ' While InSAFDesign reports design mode nothing is styled, since Init leaves mProps unset
        ' there.
        If CompGlobals.InSAFDesign(Me) Then Exit Sub

        If e.ColumnIndex = eColumns.eValue Then
            myProp = mProps.Item(mArray.Value(e.RowIndex, eColumns.ePropName))
            If myProp Is Nothing Then Exit Sub

            With myProp
                ' Locked non-group properties match neither branch and keep whatever style the
                ' cell already has.
                If Not (.PType = BProp.enuPropTypes.eptGroup) AndAlso Not .Locked Then
                    If IsNothing(.Value) Then
                        e.CellStyle.Name = "Locked"
                    Else
                        e.CellStyle.Name = "Normal"
                    End If

                    If .PType = BProp.enuPropTypes.eptColor Then
                        If Not IsNothing(myProp.Value) Then
                            e.CellStyle.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(myProp.Value))
                        End If
                    End If

                    If .PType = BProp.enuPropTypes.eptColor Then
                        If IsNothing(myProp.Value) Then
                            e.CellStyle.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(myProp.DefaultValue))
                        End If
                    End If

                ElseIf .PType = BProp.enuPropTypes.eptGroup Then
                    e.CellStyle.Name = "Locked"
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Branch order matters: a group always gets Group even if it is Disabled or Locked, and
    ''' Disabled takes precedence over Locked.
    ''' </summary>
    Private Sub PropGrid_FetchRowStyle(ByVal sender As Object, ByVal e As Mellaria.SAF.SAFGrid.SGFetchStyleEventArgs) Handles PropGrid.FetchRowStyle
        Dim myProp As BProp

        On Error Resume Next

        If CompGlobals.InSAFDesign(Me) Then Exit Sub

        myProp = mProps.Item(mArray.Value(e.RowIndex, eColumns.ePropName))
        If myProp IsNot Nothing Then
            With myProp
                If .PType = BProp.enuPropTypes.eptGroup Then
                    e.CellStyle.Name = "Group"
                ElseIf .Disabled Then
                    e.CellStyle.Name = "Deleted"
                ElseIf .Locked Then
                    e.CellStyle.Name = "Locked"
                Else
                    e.CellStyle.Name = "Normal"
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Pushes any pending cell edit into the data when focus leaves the grid.
    ''' </summary>
    Private Sub PropGrid_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PropGrid.Leave

        On Error Resume Next

        If CompGlobals.InSAFDesign(Me) Then Exit Sub

        If PropGrid.DataChanged Then
            PropGrid.UpdateData()
        End If
    End Sub

    ''' <summary>
    ''' Only the row is recorded; Nothing is passed where the column would go.
    ''' </summary>
    Private Sub PropGrid_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseDown

        On Error Resume Next

        If mGrouped Then
            PropGrid.CellContaining(eventArgs.X, eventArgs.Y, mMouseRow, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Handles clicks on the expand and check columns by hand. CellContaining returns a row
    ''' relative to the first displayed row, so FirstRow is added: with FirstRow 10, a click on the
    ''' third visible row (Row 2) uses mArray row 12.
    ''' </summary>
    Private Sub PropGrid_MouseUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseUp
        Dim Cancel As Boolean

        If CompGlobals.InSAFDesign(Me) Then Exit Sub

        On Error GoTo PropGrid_MouseUpEvent_ErrHandler

        Dim Row As Int32, Col As Int32
        PropGrid.CellContaining(eventArgs.X, eventArgs.Y, Row, Col)
        ' A click counts only if the release lands on the row recorded at MouseDown. In ungrouped
        ' mode MouseDown does not update mMouseRow, so it keeps its last value.
        If Row = mMouseRow Then
            If mGrouped Then
                If Col = eColumns.eExpand Then
                    Dim thisProp As BProp = mProps.Item(mArray.Value(Row + PropGrid.FirstRow, eColumns.ePropName))
                    With thisProp
                        If .PType = BProp.enuPropTypes.eptGroup Then
                            .Expanded = Not .Expanded
                            RaiseEvent PropertyClick(Me, New PropertyClickEventArgs(thisProp))
                            ' The refresh is posted rather than called, so the grid finishes its
                            ' own mouse handling before its rows are rebuilt.
                            BeginInvoke(New PostEventDelegate(AddressOf PropGrid_PostEvent), MSG_ME_REFRESH)
                        End If
                    End With
                End If
            End If
            If Col = eColumns.eCheck Then
                Dim thisProp As BProp = mProps.Item(mArray.Value(Row + PropGrid.FirstRow, eColumns.ePropName))
                ' Only group rows are toggled here. An item's check cell is edited through the
                ' grid and reaches BeforeColUpdate instead.
                If thisProp.PType = BProp.enuPropTypes.eptGroup Then
                    thisProp.Checked = Not thisProp.Checked


                    With PropGrid.SColumns(Col)
                        .Value = thisProp.Checked
                        If .ValueItems.Count > 0 Then
                            .Text = .ValueItems.FindDisplayValue(thisProp.Checked).ToString
                        End If
                    End With

                    ' NewValue carries the group's Value, not its check state. Handlers must read
                    ' Prop.Checked, which is already flipped, to see the new state.
                    Dim changeEA As ChangePropertyEventArgs = New ChangePropertyEventArgs(thisProp, thisProp.Value, Cancel)
                    RaiseEvent ChangeProperty(Me, changeEA)
                    ' A vetoed toggle is undone, and the next Refresh shows the old check again.
                    ' Otherwise the flag makes the next Refresh copy this group's new check state
                    ' to its items.
                    If changeEA.Cancel Then
                        thisProp.Checked = Not thisProp.Checked
                    Else
                        thisProp.SetCheckedToSubItems = True
                    End If
                    BeginInvoke(New PostEventDelegate(AddressOf PropGrid_PostEvent), MSG_ME_REFRESH)

                End If
            End If
        End If

        Exit Sub

' Any error ends the handler silently, for example when the clicked row has no property to look
' up.
PropGrid_MouseUpEvent_ErrHandler:
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after BeginInvoke. Ids other than the two constants are ignored.
    ''' </summary>
    Private Sub PropGrid_PostEvent(ByVal msgId As Integer)

        On Error Resume Next

        Select Case msgId
            Case MSG_REFRESH
                'Autoredraw nélküli RefreshData-ra, mert annak
                'van autoredraw-os változata is: a legyen a click handling végén
                Dim oldCol As Integer
                ' The current column is saved before RefreshData and set back afterward.
                oldCol = PropGrid.Col
                PropGrid.RefreshData()
                PropGrid.Col = oldCol
            Case MSG_ME_REFRESH
                Me.Refresh()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Runs when the current cell moves. Outside add-new mode it reports a newly selected property
    ''' and reshapes the single shared value column's editor (button, value list or checkbox) for
    ''' that property's type.
    ''' </summary>
    Private Sub PropGrid_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As Mellaria.SAF.SAFGrid.SGRowColChangeEventArgs) Handles PropGrid.RowColChange

        If CompGlobals.InSAFDesign(Me) Then Exit Sub

        On Error GoTo PropGrid_RowColChange_ErrHandler

        Dim itmp As Integer

        Dim oProp As BProp

        Dim oValues As Object, oTexts As Object
        Dim va As Object()
        Dim sa As String()

        Dim s As Mellaria.SAF.SAFGrid.SGrid
        s = PropGrid

        ' Without a bookmark there is no current row to configure.
        If eventArgs.Bookmark Is Nothing Then Exit Sub

        ' A move that stays on the same cell changes nothing.
        If eventArgs.LastCol = eventArgs.ColumnIndex AndAlso _
            eventArgs.LastRow = eventArgs.RowIndex Then Exit Sub

        If s.AddNewMode = Mellaria.SAF.SAFGrid.SGridAddNewModeConstants.AddNewOff Then
            ' A bookmark past the last array row falls back to the last property. For example,
            ' with rows 0 to 4, bookmark 5 uses row 4.
            If CInt(eventArgs.Bookmark) > mArray.UpperBound(1) Then
                oProp = mProps.Item(mArray.Value(mArray.UpperBound(1), eColumns.ePropName))
            Else
                oProp = mProps.Item(mArray.Value(eventArgs.Bookmark, eColumns.ePropName))
            End If

            If lastProp Is oProp Then
            Else
                lastProp = oProp
                RaiseEvent PropertyClick(Me, New PropertyClickEventArgs(lastProp))
            End If

            If eventArgs.ColumnIndex = eColumns.eName Then
                ' On the name column the cell is locked and the editor setup below is skipped, so
                ' the value column keeps its previous configuration.
                If Not s.SColumns(eColumns.eName).Locked Then   'Button nem lenne kattintható
                    With s.SColumns(eColumns.eName)
                        .Locked = True
                    End With
                End If
                'Allow add new miatt
                Exit Sub
            End If

            With s.SColumns(eColumns.eValue)
                ' Value items are cleared for every row, so a list from the previous property
                ' never carries over to this one.
                .ValueItems.Clear()
                ' Locked properties lose the button, except button-type properties, which fall
                ' through to the Select and keep theirs.
                If oProp.Locked AndAlso Not oProp.PType = BProp.enuPropTypes.eptButton Then
                    If .Button Then .Button = False
                Else
                    Select Case oProp.PType
                        Case BProp.enuPropTypes.eptText
                            If .Button Then .Button = False
                        Case BProp.enuPropTypes.eptBool
                            If .Button Then .Button = False
                            .ValueItems.Clear()
                            .ValueItems.Add(False, CompGlobals.strNo)
                            .ValueItems.Add(True, CompGlobals.strYes)
                            .ValueItems.Presentation = Mellaria.SAF.SAFGrid.SGValueItems.ValueItemsType.ValueItemsPresentationCheckBox
                        Case BProp.enuPropTypes.eptMemo, _
                            BProp.enuPropTypes.eptFont, _
                            BProp.enuPropTypes.eptColor, _
                            BProp.enuPropTypes.eptFile, _
                            BProp.enuPropTypes.eptFolder, _
                            BProp.enuPropTypes.eptButton
                            If Not .Button Then .Button = True
                        Case BProp.enuPropTypes.eptTree
                            If Not .Button Then .Button = True
                        Case BProp.enuPropTypes.eptList
                            If .Button Then .Button = False
                            .ValueItems.Clear()
                            ' Choices come from the parallel TextArray and ValueArray, each text
                            ' paired with the value at the same index. Arrays with different
                            ' bounds raise an error, which ends the handler.
                            oTexts = oProp.TextArray
                            oValues = oProp.ValueArray
                            If IsArray(oTexts) Then
                                sa = CType(oTexts, String())
                                va = CType(oValues, Object())
                                For itmp = LBound(sa) To UBound(sa)
                                    .ValueItems.Add(va(itmp), sa(itmp))
                                Next
                            End If

                        Case Else
                            If .Button Then .Button = False
                    End Select
                End If
            End With
        Else
            ' In add-new mode the name column is unlocked so a new name can be typed, and the grid
            ' is reloaded.
            If s.SColumns(eColumns.eName).Locked Then
                With s.SColumns(eColumns.eName)
                    .Locked = False
                End With
                s.RefreshData()

            End If
        End If

        ' Refetching the row and all columns redraws the grid with the new editor settings.
        s.RefetchRow(Nothing)
        s.RefetchCol(-1)
        s = Nothing
        Exit Sub

' Errors end the handler without the refetch.
PropGrid_RowColChange_ErrHandler:
    End Sub

    ''' <summary>
    ''' Opens the editor for the current row's type: button properties go to the host, memo to
    ''' EditMemo, and colour, file and folder to dialogs. A dialog result is offered through
    ''' ChangeProperty and stored only if not cancelled, and the cell text is then rewritten from
    ''' the property's Text.
    ''' </summary>
    Private Sub PropGrid_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs) Handles PropGrid.ButtonClick
        Dim Cancel As Boolean

        On Error Resume Next

        ' The expand column holds images and has no property button.
        If eventArgs.ColumnIndex = eColumns.eExpand Then Exit Sub
        Dim thisProp As BProp = mProps.Item(mArray.Value(PropGrid.Bookmark, eColumns.ePropName))
        With thisProp
            Select Case .PType
                Case BProp.enuPropTypes.eptButton
                    ' Cancel starts False. If the host leaves it False, the property's Text, which
                    ' the host may have changed, is written into the cell.
                    Dim btncEA As ButtonClickEventArgs = New ButtonClickEventArgs(thisProp, Cancel)
                    RaiseEvent ButtonClick(Me, btncEA)
                    If Not btncEA.Cancel Then
                        mArray.Value(PropGrid.Bookmark, eColumns.eValue) = .Text
                        PropGrid.Text = .Text
                        PropGrid.RefetchCol(-1)
                        PropGrid.InvalidateCell(eventArgs.ColumnIndex, eventArgs.RowIndex)
                        PropGrid.RefreshEditorStyle()
                    End If
                Case BProp.enuPropTypes.eptMemo
                    RaiseEvent EditMemo(Me, New EditMemoEventArgs(thisProp))
                Case BProp.enuPropTypes.eptColor

                    On Error Resume Next

                    PropDlgColor.FullOpen = True
                    ' The dialog opens at the current colour, converted from its OLE integer. If
                    ' Value does not convert, the error is skipped and the dialog keeps its
                    ' previous colour.
                    PropDlgColor.Color = System.Drawing.ColorTranslator.FromOle(CInt(.Value))
                    ' Cancel leaves the colour as it was, with no ChangeProperty.
                    Dim colorResult As Windows.Forms.DialogResult = PropDlgColor.ShowDialog()

                    ' Err.Number is checked so that a failure while showing the dialog is treated
                    ' like Cancel.
                    If Err.Number = 0 And colorResult <> Windows.Forms.DialogResult.Cancel Then

                        Dim lNewColor As Integer
                        ' Stored as an OLE colour integer, the same form FetchCellStyle converts
                        ' back.
                        lNewColor = System.Drawing.ColorTranslator.ToOle(PropDlgColor.Color)

                        Dim e As ChangePropertyEventArgs = New ChangePropertyEventArgs(thisProp, lNewColor, Cancel)
                        RaiseEvent ChangeProperty(Me, e)

                        If Not e.Cancel Then
                            .Value = lNewColor
                            mArray.Value(PropGrid.Bookmark, eColumns.eValue) = .Text
                            PropGrid.Text = .Text
                            PropGrid.RefetchCol(-1)
                            PropGrid.InvalidateCell(eventArgs.ColumnIndex, eventArgs.RowIndex)
                            PropGrid.RefreshEditorStyle()
                        End If
                    End If


                Case BProp.enuPropTypes.eptFile

                    On Error Resume Next

                    PropDlgColor.FullOpen = True
                    PropDlgOpen.CheckFileExists = True
                    PropDlgOpen.CheckPathExists = True
                    ' Filter_Renamed supplies the dialog's filter, and the current Value is the
                    ' starting file name.
                    PropDlgOpen.Filter = .Filter_Renamed
                    PropDlgOpen.FileName = CStr(.Value)
                    Dim fileResult As Windows.Forms.DialogResult = PropDlgOpen.ShowDialog()

                    If Err.Number = 0 And fileResult <> Windows.Forms.DialogResult.Cancel Then
                        Dim sNewValue As String = PropDlgOpen.FileName
                        Dim e As ChangePropertyEventArgs = New ChangePropertyEventArgs(thisProp, sNewValue, Cancel)
                        RaiseEvent ChangeProperty(Me, e)
                        If Not e.Cancel Then
                            .Value = sNewValue
                            mArray.Value(PropGrid.Bookmark, eColumns.eValue) = .Text
                            PropGrid.Text = .Text
                            PropGrid.RefetchCol(-1)
                        End If
                    End If
                Case BProp.enuPropTypes.eptFolder

                    On Error Resume Next

                    Dim NewValue As String = .Text

                    ' The browser starts from the shown text. When it returns True, NewValue as
                    ' left by BrowseForFolder is offered through ChangeProperty.
                    Dim diralrend As Boolean = CompGlobals.BrowseForFolder(Me, "", NewValue, True)

                    If diralrend Then
                        Dim e As ChangePropertyEventArgs = New ChangePropertyEventArgs(thisProp, NewValue, Cancel)
                        RaiseEvent ChangeProperty(Me, e)
                        If Not e.Cancel Then
                            .Value = NewValue
                            mArray.Value(PropGrid.Bookmark, eColumns.eValue) = .Text
                            PropGrid.Text = .Text
                            PropGrid.RefetchCol(-1)
                        End If
                    End If
                ' These types open nothing from the button.
                Case BProp.enuPropTypes.eptFont, _
                    BProp.enuPropTypes.eptArray, _
                    BProp.enuPropTypes.eptGroup, _
                    BProp.enuPropTypes.eptHotkey, _
                    BProp.enuPropTypes.eptTime, _
                    BProp.enuPropTypes.eptTree

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Each call appends two styles and four columns to PropGrid. Calling it again after the
    ''' constructor would change the column layout the eColumns indexes rely on.
    ''' </summary>
    Public Sub Init()
        On Error Resume Next

        ' The data objects are created only at run time; at design time mProps and mArray stay
        ' Nothing.
        If Not Me.DesignMode AndAlso Not CompGlobals.InSAFDesign(Me) Then
            mProps = New BProps()
            mArray = New Mellaria.SAF.SAFGrid.SGXArray()
        End If

        ' Both styles derive from Normal and change only the background. FetchRowStyle selects
        ' Group by name.
        Dim oStyle As Mellaria.SAF.SAFGrid.SGridStyle = PropGrid.Styles.Add("PMColumn", "Normal")
        With oStyle
            .BackColor = System.Drawing.SystemColors.ButtonFace
        End With
        oStyle = PropGrid.Styles.Add("Group", "Normal")
        With oStyle
            .BackColor = System.Drawing.SystemColors.ButtonFace
        End With

        Dim oCol As System.Windows.Forms.DataGridViewColumn
        Dim oCheckCol As Mellaria.SAF.SAFGrid.SGridColumn
        ' Columns are added in eColumns order (expand, check, name, value), so their positions
        ' must stay in step with the enum.
        With PropGrid.Columns
            oCol = New System.Windows.Forms.DataGridViewImageColumn()
            oCol.ReadOnly = True
            oCol.Width = 15
            .Add(oCol)
            oCheckCol = New Mellaria.SAF.SAFGrid.SGridColumn()
            ' The check column maps False and True through translated value items and starts
            ' hidden until CheckBoxColumn shows it.
            oCheckCol.CheckBox = True
            oCheckCol.ValueItems.Add(False, "false")
            oCheckCol.ValueItems.Add(True, "true")
            oCheckCol.ValueItems.Translate = True
            oCheckCol.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            oCheckCol.Width = 22
            oCheckCol.Visible = False
            .Add(oCheckCol)
            oCol = New Mellaria.SAF.SAFGrid.SGridColumn()
            oCol.ReadOnly = True
            .Add(oCol)
            oCol = New Mellaria.SAF.SAFGrid.SGridColumn()
            ' The value column fills the remaining width, while Refresh sets the name column's
            ' width from the captions.
            oCol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
            CType(oCol, Mellaria.SAF.SAFGrid.SGridColumn).FetchStyle = True
            .Add(oCol)
        End With

        If Not Me.DesignMode Then
            ' Binding the array makes the grid read its cells from mArray, which Refresh fills.
            PropGrid.Array = mArray
            With PropGrid.Columns(eColumns.eExpand)
                .DefaultCellStyle.BackColor = System.Drawing.SystemColors.ButtonFace
            End With
        End If
    End Sub

    Private Sub PropSheet_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next

        If CompGlobals.InSAFDesign(Me) Then Exit Sub

        ' Leaves a 2-pixel margin on each side. For a 200 x 100 client area the grid gets 196 x 96
        ' at (2, 2).
        PropGrid.SetBounds(Me.ClientRectangle.Left + 2, Me.ClientRectangle.Top + 2, Me.ClientRectangle.Width - 4, Me.ClientRectangle.Height - 4)
    End Sub

    Private Sub UserControl_Terminate()
        ' Drops the references to the last selection, the collection and the array.
        lastProp = Nothing
        mProps = Nothing
        mArray = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds mArray from mProps in collection order, sizes the name column from the captions,
    ''' and restores the scroll position, bookmark and column afterward.
    ''' </summary>
    Public Overrides Sub Refresh()
        Dim bChecked As Boolean, bSetChecked As Boolean
        Dim maxWidth As Integer
        Dim bHide As Boolean
        Dim textWidth As Integer

        On Error Resume Next

        Dim R As Integer
        ' The view is saved before the rebuild. A FirstRow of -1 is treated as 0.
        Dim oldFirstRow As Integer = PropGrid.FirstRow
        If oldFirstRow = -1 Then oldFirstRow = 0
        Dim oldCol As Integer = PropGrid.Col
        Dim oldBookmark As Object = PropGrid.Bookmark

        On Error GoTo Refresh_ErrHandler

        PropGrid.SColumns(eColumns.eName).ValueItems.Clear()
        ' The array is first sized for every property, then trimmed to the R rows actually
        ' written.
        mArray.ReDimArray(mProps.Count - 1, PropGrid.Columns.Count)
        R = 0

        Dim oFont As System.Drawing.Font
        For Each oProp As BProp In mProps
            With oProp
                ' Groups appear only in grouped mode. A group's state sets bHide, bChecked and
                ' bSetChecked for every item after it until the next group; in ungrouped mode
                ' these flags keep their False start.
                If .PType = BProp.enuPropTypes.eptGroup Then
                    If mGrouped Then
                        ' For example, a visible but collapsed group shows its own row but hides
                        ' all of its items.
                        bHide = Not (.Expanded AndAlso .Visible)
                        If .Visible Then
                            mArray.Value(R, eColumns.eExpand) = If(.Expanded, PropImgLst2.Images("minus"), PropImgLst2.Images("plus"))
                            bChecked = .Checked
                            ' SetCheckedToSubItems is read and cleared at once, so a group's check
                            ' is copied to its items during one Refresh only.
                            bSetChecked = .SetCheckedToSubItems
                            .SetCheckedToSubItems = False
                            mArray.Value(R, eColumns.eCheck) = bChecked
                            mArray.Value(R, eColumns.eName) = .Caption
                            mArray.Value(R, eColumns.eValue) = .Text
                            mArray.Value(R, eColumns.ePropName) = .Name
                            R = R + 1
                            ' Group captions are measured in a bold copy of the control font,
                            ' which is disposed straight away; items are measured with the grid
                            ' font.
                            oFont = New System.Drawing.Font(MyBase.Font, MyBase.Font.Style Or System.Drawing.FontStyle.Bold)
                            textWidth = System.Windows.Forms.TextRenderer.MeasureText(.Caption, oFont).Width
                            oFont.Dispose()
                            oFont = Nothing
                        End If
                    End If
                ElseIf .Visible Then
                    If Not bHide Then
                        ' Items take their group's check state and have Tag set to True when the
                        ' group asked for the copy.
                        If bSetChecked Then
                            .Checked = bChecked
                            .Tag = True
                        End If
                        mArray.Value(R, eColumns.eExpand) = PropImgLst2.Images("blank")
                        mArray.Value(R, eColumns.eCheck) = .Checked
                        mArray.Value(R, eColumns.eName) = .Caption
                        mArray.Value(R, eColumns.eValue) = .Text
                        mArray.Value(R, eColumns.ePropName) = .Name
                        R = R + 1
                    End If
                    ' The width is measured even when the item is hidden, so captions inside
                    ' collapsed groups still widen the name column.
                    textWidth = System.Windows.Forms.TextRenderer.MeasureText(.Caption, PropGrid.Font).Width
                ElseIf Not bHide Then
                    PropGrid.SColumns(eColumns.eName).ValueItems.Add(.Name, .Caption)
                End If
            End With
            ' textWidth keeps its last value when a branch measures nothing, so such a property
            ' compares the previous width again.
            If textWidth > maxWidth Then maxWidth = textWidth
        Next

        mArray.ReDimArray(R - 1, PropGrid.Columns.Count)
        ' 60 is used when no caption was measured.
        If maxWidth = 0 Then maxWidth = 60

        With PropGrid
            PropGrid.ApproxCount = mArray.Count(1)
            ' The name column is capped at two thirds of the grid width. For a 300-pixel grid, a
            ' 250-pixel caption is cut to 200, and adding 6 gives 206.
            If maxWidth > .Width / 1.5 Then
                maxWidth = CInt(.Width / 1.5)
            End If
            .Columns(eColumns.eExpand).Visible = mGrouped
            .Columns(eColumns.eName).Width = maxWidth + 6
            ' A bookmark past the new last row is cleared before the reload.
            If CInt(.Bookmark) >= R Then
                .Bookmark = Nothing
            End If
            .ResumeLayout()
            .RefreshData()

            ' Restoring may fail when the old row or position no longer exists; those errors are
            ' ignored.
            On Error Resume Next

            .FirstRow = oldFirstRow
            .Bookmark = CInt(oldBookmark)
            .Col = oldCol
        End With
        Exit Sub

Refresh_ErrHandler:
    End Sub

    Private Sub PropGrid_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles PropGrid.KeyDown

        On Error Resume Next

        OnKeyDown(eventArgs)
        ' And binds tighter than Or, so this reads as F4 with no modifiers, or Down with Alt.
        ' Either key opens the current cell's editor as its button would.
        If eventArgs.KeyCode = Keys.F4 And eventArgs.Modifiers = 0 _
            Or eventArgs.KeyCode = Keys.Down And eventArgs.Alt Then
            PropGrid_ButtonClick(PropGrid, New System.Windows.Forms.DataGridViewCellEventArgs(PropGrid.Col, PropGrid.Row))
        End If

    End Sub


    Private Sub PropGrid_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PropGrid.KeyPress
        Dim Refr As Boolean

        On Error Resume Next

        ' After typing, a MouseUp matches only a row that a new MouseDown has recorded.
        mMouseRow = -1

        OnKeyPress(eventArgs)

        If mGrouped Then
            ' Checks whether the typed character is + or -.
            If InStr("+-", eventArgs.KeyChar, CompareMethod.Text) > 0 Then
                Dim thisProp As BProp = mProps.Item(mArray.Value(PropGrid.Bookmark, eColumns.ePropName))
                With thisProp
                    If .PType = BProp.enuPropTypes.eptGroup Then
                        ' A key only expands a collapsed group or collapses an expanded one. For
                        ' example, + on an open group does nothing and posts no refresh.
                        If eventArgs.KeyChar = "+" And Not .Expanded Then
                            .Expanded = True
                            Refr = True
                        ElseIf eventArgs.KeyChar = "-" And .Expanded Then
                            .Expanded = False
                            Refr = True
                        End If
                    End If
                End With

                If Refr Then
                    RaiseEvent PropertyClick(Me, New PropertyClickEventArgs(thisProp))
                    BeginInvoke(New PostEventDelegate(AddressOf PropGrid_PostEvent), MSG_ME_REFRESH)
                End If
            End If
        End If

        ' Date and time properties hand the key to DF_KeyPress, which sets Handled when it
        ' swallows the key. Time cells use the HH:MM mask.
        Dim oprop As BProp = mProps.Item(mArray.Value(PropGrid.Bookmark, eColumns.ePropName))
        If oprop.PType = BProp.enuPropTypes.eptDate Then
            DF_KeyPress(AscW(eventArgs.KeyChar), eventArgs.Handled)
        ElseIf oprop.PType = BProp.enuPropTypes.eptTime Then
            DF_KeyPress(AscW(eventArgs.KeyChar), eventArgs.Handled, "HH:MM")
        End If
    End Sub

    Private Sub PropGrid_KeyUpEvent(ByVal eventSender As Object, ByVal e As KeyEventArgs) Handles PropGrid.KeyUp
        OnKeyUp(e)
    End Sub

    ''' <summary>
    ''' Converts the typed text with TextToValue and offers the result through ChangeProperty before
    ''' storing it. If the change is cancelled, a Refresh is posted so the grid shows the stored
    ''' value again.
    ''' </summary>
    Private Sub PropGrid_BeforeColUpdate(ByVal eventSender As System.Object, ByVal eventArgs As Mellaria.SAF.SAFGrid.SGCellValidatingEventArgs) Handles PropGrid.BeforeColUpdate

        On Error Resume Next

        If CompGlobals.InSAFDesign(Me) Then Exit Sub

        Dim Cancel As Boolean

        Dim thisProp As BProp = mProps.Item(mArray.Value(PropGrid.Bookmark, eColumns.ePropName))

        Dim txtToConvert As String = CStr(eventArgs.FormattedValue)
        Dim NewValue As Object = thisProp.TextToValue(txtToConvert)

        On Error Resume Next

        ' When conversion gives nothing for non-empty text, hotkeys beep and reject the entry.
        ' Other types match the text against the column's display values; for example, a list item
        ' showing "Red" for value 1 turns "Red" into 1.
        If IsNothing(NewValue) OrElse CStr(NewValue) = "" Then
            If txtToConvert <> "" Then
                If thisProp.PType = BProp.enuPropTypes.eptHotkey Then
                    Beep()
                    eventArgs.Cancel = True
                    Exit Sub
                Else
                    If PropGrid.SColumns(eventArgs.ColumnIndex).hasValueItems Then
                        For Each ivi As Mellaria.SAF.SAFGrid.SGValueItem In PropGrid.SColumns(eventArgs.ColumnIndex).ValueItems
                            If ivi.DisplayValue.Equals(txtToConvert) Then
                                NewValue = ivi.Value
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ' Cancel starts False; only a handler can set it.
        Dim changeEA As ChangePropertyEventArgs = New ChangePropertyEventArgs(thisProp, NewValue, Cancel)
        RaiseEvent ChangeProperty(Me, changeEA)
        If Not changeEA.Cancel Then
            If eventArgs.ColumnIndex = eColumns.eValue Then
                thisProp.Value = NewValue
                'text visszaállítás, ha zárolt property-ről van szó
            ElseIf eventArgs.ColumnIndex = eColumns.eCheck Then
                ' The check column stores the cell's Boolean and leaves Value alone. Exit Sub
                ' skips the text fix-ups below.
                thisProp.Checked = CBool(eventArgs.FormattedValue)
                With PropGrid.SColumns(eventArgs.ColumnIndex)
                    .Value = thisProp.Checked
                End With
                Exit Sub
            End If

            If thisProp.PType = BProp.enuPropTypes.eptHotkey Then
                ' Hotkeys always show the property's own formatted text, whatever was typed.
                PropGrid.SColumns(eventArgs.ColumnIndex).Text = thisProp.Text
            ElseIf txtToConvert = "" Then
                'azért volt else if, mert mindkét esetben ugyanez a minta alapján ugyanez volt
                If thisProp.PType = BProp.enuPropTypes.eptBool AndAlso thisProp.Context = "G" Then
                    thisProp.Value = thisProp.DefaultValue
                Else
                    thisProp.Value = Nothing
                End If
                ' If the property's text for the cleared value is not empty, the cell is rewritten
                ' with it, and a Refresh is posted when a default exists.
                If thisProp.Text <> txtToConvert Then
                    PropGrid.SColumns(eventArgs.ColumnIndex).Text = thisProp.Text
                    'Refresh
                    If Not IsNothing(thisProp.DefaultValue) Then
                        BeginInvoke(New PostEventDelegate(AddressOf PropGrid_PostEvent), MSG_ME_REFRESH)
                    End If
                End If
            Else
                If Not (thisProp.Text = txtToConvert) And thisProp.SelectOnly Then
                    'select-only propertyknél a visszaírás
                    'igazából minden esetben történne, csak a 
                    'fenti thisProp.Value = NewValue nem befolyásolható
                    'úgy, hogy a text-et vissza kell állítani,
                    'mert pl. a check prop disabled
                    PropGrid.SColumns(eventArgs.ColumnIndex).Text = thisProp.Text
                End If
            End If
        Else
            BeginInvoke(New PostEventDelegate(AddressOf PropGrid_PostEvent), MSG_ME_REFRESH)
        End If
    End Sub

    Private Sub PropGrid_BeforeColEdit(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles PropGrid.BeforeColEdit

        On Error Resume Next

        If CompGlobals.InSAFDesign(Me) Then Exit Sub
        ' The three checks are independent, so any one of them cancels the edit: locked
        ' properties, groups and font properties.
        Dim oProp As BProp = mProps.Item(mArray.Value(PropGrid.Bookmark, eColumns.ePropName))

        If oProp.Locked Then eventArgs.Cancel = True
        If oProp.PType = BProp.enuPropTypes.eptGroup Then
            eventArgs.Cancel = True
        End If
        If oProp.PType = BProp.enuPropTypes.eptFont Then
            eventArgs.Cancel = True
        End If
    End Sub

    Private Sub PropGrid_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PropGrid.Change

        On Error Resume Next

        ' Change is raised first. DF_Change then finishes the separator insertion that DF_KeyPress
        ' prepared.
        RaiseEvent Change(Me, Nothing)

        DF_Change()
    End Sub

    Public Sub ReBind()

        On Error Resume Next

        ' The bookmark moves to 1 before the rebind, and any error is ignored.
        PropGrid.Bookmark = 1
        PropGrid.ReBind()
    End Sub

    ''' <summary>
    ''' State passed from DF_KeyPress to DF_Change. KeyPress records the template text and selection
    ''' and sets mdf_Process, and the next Change uses them once.
    ''' </summary>
    Dim mdf_Process As Boolean, mdf_Text As String, mdf_SelStart As Int32, mdf_SelLength As Int32
    ''' <summary>
    ''' The short-date pattern and the zero-based positions of its two separators, filled on first
    ''' use by DF_Init.
    ''' </summary>
    Dim SystemDateFormat As String
    Dim FirstPeriodPos As Integer, SecondPeriodPos As Integer
    Dim bDFInit As Boolean
    Dim bCheckBoxColumn As Boolean

    ''' <summary>
    ''' Runs on each grid Change. When the caret sits at the end of the text and has just reached a
    ''' separator position, the separator is appended. The rest of the template mdf_Text is then put
    ''' back as a selected tail, so further typing overwrites it.
    ''' </summary>
    Private Sub DF_Change()
        Dim DateText As String
        Dim myProp As BProp

        Dim s As Mellaria.SAF.SAFGrid.SGrid
        ' lInProcess stops reentry when setting s.Text below raises Change again.
        Static lInProcess As Boolean

        On Error Resume Next

        If Not bDFInit Then
            DF_Init()
            bDFInit = True
        End If

        If lInProcess Then Exit Sub

        ' Only a keystroke flagged by DF_KeyPress is processed, and the flag is cleared at once.
        If Not mdf_Process Then Exit Sub

        mdf_Process = False

        lInProcess = True

        On Error Resume Next

        myProp = mProps.Item(mArray.Value(PropGrid.Bookmark, eColumns.ePropName))

        ' Set the grid we use
        s = PropGrid

        ' Get the text of the grid
        DateText = s.Text
        ' See if the length is greater than 0.  If you leave part of the
        ' entry empty, SelLength more than 0.
        If mdf_SelLength > 0 Then
            mdf_Process = True
            mdf_SelLength = 0
        ElseIf s.SelLength = 0 And s.SelStart = Len(DateText) Then
            ' See if there the enty is full.  It is full, the user
            ' is typing into the middle of the grid.  If the grid is
            ' full and the user presses "1" twice and then "2", the
            ' user will be typing into the middle of the enty.  This
            ' ELSE statement wouldn't be called.
            ' See if the user pressed "1" twice and the "/" is missing.
            If Not myProp Is Nothing Then
                If myProp.PType = BProp.enuPropTypes.eptTime Then
                    ' Vb6Format with ":" yields the time separator. For time entries it is
                    ' appended once two digits are typed (caret at 2).
                    If Strings.Right(DateText, 1) <> Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, ":") Then
                        If s.SelStart = 2 Or (s.SelStart = 5 And Len("HH:MM") > 5) Then
                            DateText = DateText & Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, ":")
                        End If
                    End If
                Else
                    ' Dates use the positions from DF_Init. With a dd.mm.yyyy pattern these are 2
                    ' and 5, so typing "12" becomes "12." with the caret after it.
                    If Strings.Right(DateText, 1) <> Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, "/") Then
                        If s.SelStart = FirstPeriodPos Or s.SelStart = SecondPeriodPos Then
                            DateText = DateText & Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, "/")
                        End If
                    End If
                End If
            Else
                If Strings.Right(DateText, 1) <> Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, "/") Then
                    If s.SelStart = FirstPeriodPos Or s.SelStart = SecondPeriodPos Then
                        DateText = DateText & Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, "/")
                    End If
                End If
            End If
            ' The caret goes to the end of the typed part, and the rest of the template is
            ' appended and selected. For example, with a 10-character mdf_Text and 3 typed
            ' characters, the last 7 are appended and selected.
            mdf_SelStart = Len(DateText)
            mdf_SelLength = Len(mdf_Text) - Len(DateText)
            s.Text = DateText & Strings.Right(mdf_Text, mdf_SelLength)
            s.SelStart = mdf_SelStart
            s.SelLength = mdf_SelLength
        End If

        s = Nothing

        lInProcess = False
    End Sub

    ''' <summary>
    ''' Builds the short-date pattern by formatting the day that OLE value 1 denotes and replacing
    ''' its day, month and year digits with dd, mm and yyyy. It also finds where the separators fall
    ''' in that pattern.
    ''' </summary>
    Private Sub DF_Init()

        On Error Resume Next

        mdf_Text = PropGrid.Text
        mdf_SelStart = PropGrid.SelStart

        SystemDateFormat = Replace(Replace(Replace(CStr(Date.FromOADate(1)), "31", "dd"), "12", "mm"), "1899", "yyyy")
        ' Subtracting 1 turns InStr's 1-based result into the 0-based caret position that SelStart
        ' uses.
        FirstPeriodPos = InStr(1, SystemDateFormat, Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, "/")) - 1
        If FirstPeriodPos > 0 Then
            SecondPeriodPos = InStr(FirstPeriodPos + 2, SystemDateFormat, Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, "/")) - 1
        Else
            ' With no separator found, the positions default to 2 and 5, as in a dd.mm.yyyy
            ' layout.
            FirstPeriodPos = 2
            SecondPeriodPos = 5
        End If
    End Sub

    ''' <summary>
    ''' Filters and rewrites keys typed into a date or time cell. A swallowed key leaves KeyAscii at
    ''' 0 and is reported as Handled. An accepted key records mdf_Text, the selection and
    ''' mdf_Process so that DF_Change can append separators after the grid updates its text.
    ''' </summary>
    Private Sub DF_KeyPress(ByRef KeyAscii As Integer, ByRef Handled As Boolean, Optional ByRef Mask As String = "")
        Dim DateText As String
        Dim TimeEntry As Boolean

        Dim PeriodChar As String
        Dim SelTextWhole As Boolean
        Dim DateInput As String
        Dim Rep As String
        Dim OldSelStart As Integer

        On Error Resume Next

        PeriodChar = Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, "/")

        If Not bDFInit Then
            DF_Init()
            bDFInit = True
        End If

        Dim s As Mellaria.SAF.SAFGrid.SGrid = PropGrid

        ' True only when the whole non-empty text is selected, which enables stepping the date
        ' with + and -.
        SelTextWhole = s.Text = s.SelText And s.SelLength > 0
        ' A mask containing a colon switches to time entry with ":" as the separator; otherwise
        ' the system date pattern is the template.
        If Mask <> "" Then
            DateInput = Mask
            If InStr(DateInput, ":") > 0 Then
                TimeEntry = True
                PeriodChar = ":"
            End If
        Else
            DateInput = SystemDateFormat
        End If

        'Cheat for Today
        If KeyAscii = 4 And Not TimeEntry Then
            s.EditActive = True
            s.Text = Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, SystemDateFormat)
            s.SelStart = 0
            s.SelLength = Len(s.Text)
            KeyAscii = 0
        ElseIf KeyAscii = Asc(vbBack) Then

            If s.SelStart > 1 Then
                'Get out the period when is needed
                mdf_Text = s.Text
                ' Backspace just after a separator also takes the digit before it. For example,
                ' with "12.5" and the caret at 3, the last three characters are selected and the
                ' backspace leaves "1".
                If Mid(s.Text, s.SelStart, 1) = PeriodChar Then
                    'How to calculate DateText here can see when changed mdf_Text....
                    DateText = Strings.Left(s.Text, s.SelStart - 2)
                Else
                    DateText = Strings.Left(s.Text, s.SelStart - 1)
                End If
                s.SelStart = Len(DateText)
                s.SelLength = Len(s.Text) - Len(DateText)
                mdf_SelLength = 0
            ElseIf s.SelStart = 1 Then
                ' At caret 1 the key is swallowed and the whole text selected instead.
                s.Text = s.Text
                s.SelStart = 0
                s.SelLength = Len(s.Text)
                KeyAscii = 0
            End If
            mdf_Process = True
        ElseIf SelTextWhole And KeyAscii = Asc("+") And Not TimeEntry Then
            s.EditActive = True
            ' With everything selected, + and - move the date one day forward or back through its
            ' OLE day number, then reselect the whole text.
            s.Text = Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Date.FromOADate(CDate(s.Text).ToOADate + 1), SystemDateFormat)
            s.SelStart = 0
            s.SelLength = Len(s.Text)
            KeyAscii = 0
        ElseIf SelTextWhole And KeyAscii = Asc("-") And Not TimeEntry Then
            s.EditActive = True
            s.Text = Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Date.FromOADate(CDate(s.Text).ToOADate - 1), SystemDateFormat)
            s.SelStart = 0
            s.SelLength = Len(s.Text)
            KeyAscii = 0
        ElseIf KeyAscii = Asc(",") Or KeyAscii = Asc("-") Or KeyAscii = Asc(".") Or KeyAscii = Asc("/") Or KeyAscii = Asc(":") And TimeEntry Then
            ' On an empty cell, a separator key fills in today formatted with the template and
            ' selects from position 3 to the end.
            If Len(s.Text) = 0 Then
                s.EditActive = True
                s.Text = Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, DateInput)
                s.SelStart = 3
                s.SelLength = Len(s.Text) - 3
                KeyAscii = 0
            ElseIf Len(s.Text) < Len(DateInput) Then
                mdf_Text = Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, DateInput)
                If (s.SelStart <= FirstPeriodPos) Then
                    s.SelStart = FirstPeriodPos + 1
                    s.Text = s.Text & Mid(mdf_Text, s.SelStart + 1)
                    s.SelStart = FirstPeriodPos + 1
                    s.SelLength = Len(s.Text) - s.SelStart
                    KeyAscii = 0
                ElseIf (s.SelStart <= SecondPeriodPos) And Not TimeEntry Then
                    s.SelStart = SecondPeriodPos + 1
                    s.Text = s.Text & Mid(mdf_Text, s.SelStart + 1)
                    s.SelStart = SecondPeriodPos + 1
                    s.SelLength = Len(s.Text) - s.SelStart
                    KeyAscii = 0
                ElseIf TimeEntry And s.SelStart > FirstPeriodPos Then
                    KeyAscii = 0
                End If
            ElseIf s.SelStart > 1 And Mid(s.Text, If(s.SelStart = 0, 1, s.SelStart), 1) = PeriodChar And s.SelStart = SecondPeriodPos Then
                KeyAscii = 0
            ElseIf Strings.Left(s.SelText, 1) = PeriodChar Then
                s.SelStart = s.SelStart + 1
                s.SelLength = Len(s.Text) - s.SelStart
                KeyAscii = 0
            ElseIf s.SelLength = 0 Then
                If Len(s.Text) < Len(DateInput) Then
                    mdf_Text = Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, DateInput)
                Else
                    mdf_Text = s.Text
                End If
                KeyAscii = 0
                mdf_SelStart = s.SelStart
                mdf_SelLength = s.SelLength
                mdf_Process = True
            ElseIf Mid(s.SelText, 2, 1) = PeriodChar And Not (Mid(s.Text, s.SelStart, 1) = "0") Then
                'Insert a "0" when a number between a PeriodChar
                s.EditActive = True
                OldSelStart = s.SelStart
                Rep = Strings.Left(s.Text, s.SelStart) & " " & Strings.Right(s.Text, Len(s.Text) - s.SelStart - 1)
                s.Text = Rep
                s.Text = Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(s.Text, DateInput)
                s.SelStart = OldSelStart + 2
                s.SelLength = Len(s.Text) - s.SelStart
                KeyAscii = 0
            ElseIf Mid(s.SelText, 3, 1) = PeriodChar Then
                s.SelStart = s.SelStart + 3
                s.SelLength = Len(s.Text) - s.SelStart
                KeyAscii = 0
            ElseIf Mid(s.SelText, 2, 1) = PeriodChar Then
                s.SelStart = s.SelStart + 2
                s.SelLength = Len(s.Text) - s.SelStart
                KeyAscii = 0
            ElseIf InStr(1, s.SelText, PeriodChar) < 1 Then
                KeyAscii = 0
            End If
        ElseIf s.SelStart >= 10 Or (s.SelStart >= Len(DateInput) And KeyAscii <> Asc(vbBack) And KeyAscii <> Keys.Delete) Then
            KeyAscii = 0
        ElseIf IsNumeric(ChrW(KeyAscii)) Or KeyAscii < 32 Or ChrW(KeyAscii) = PeriodChar Then
            If Len(s.Text) < Len(DateInput) Then
                mdf_Text = Mellaria.SAF.VB6Helper.VB6Helper.Vb6Format(Today, DateInput)
            Else
                mdf_Text = s.Text
            End If
            mdf_SelStart = s.SelStart
            mdf_SelLength = s.SelLength
            mdf_Process = True
        Else
            KeyAscii = 0
        End If

        s = Nothing

        ' Every swallowed key is reported to the grid as handled.
        If KeyAscii = 0 Then Handled = True
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property RowHeight() As Integer
        Get
            RowHeight = PropGrid.RowHeight
        End Get
        Set(ByVal Value As Integer)
            PropGrid.RowHeight = Value
        End Set
    End Property

    Public ReadOnly Property VScrollWidth() As Integer
        Get
            VScrollWidth = PropGrid.VScrollWidth
        End Get
    End Property

    Private Sub PropGrid_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles PropGrid.Scroll
        ' Forwards the grid's scrolling to the control's own Scroll event.
        OnScroll(e)
    End Sub

    Private Sub PropGrid_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles PropGrid.PreviewKeyDown
        ' Keypad + and - arrive here by key code, while the typed characters are handled in
        ' KeyPress. Each path acts only when the group's expanded state would actually change.
        If (mGrouped) AndAlso _
            (e.KeyCode = Keys.Add OrElse _
            e.KeyCode = Keys.Subtract) Then
            Dim refr As Boolean
            Dim thisProp As BProp = mProps.Item(mArray.Value(PropGrid.Bookmark, eColumns.ePropName))
            With thisProp
                If .PType = BProp.enuPropTypes.eptGroup Then
                    If (e.KeyCode = Keys.Add) AndAlso Not .Expanded Then
                        .Expanded = True
                        refr = True
                    ElseIf (e.KeyCode = Keys.Subtract) AndAlso .Expanded Then
                        .Expanded = False
                        refr = True
                    End If
                End If
            End With

            If refr Then

                RaiseEvent PropertyClick(Me, New PropertyClickEventArgs(thisProp))
                BeginInvoke(New PostEventDelegate(AddressOf PropGrid_PostEvent), MSG_ME_REFRESH)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Carries the property that was selected, expanded or collapsed.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("PropertyClickEventArgs_NET.PropertyClickEventArgs")> _
    Public NotInheritable Class PropertyClickEventArgs
        Inherits System.EventArgs
        Public Prop As BProp
        Public Sub New(ByVal Prop As BProp)
            Me.Prop = Prop
        End Sub
    End Class

    ''' <summary>
    ''' Cancel is copied from the ByRef argument when the object is built. A handler's change lives
    ''' only in this object, which is why the raisers above read e.Cancel afterward.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("ChangePropertyEventArgs_NET.ChangePropertyEventArgs")> _
    Public NotInheritable Class ChangePropertyEventArgs
        Inherits System.EventArgs
        Public Prop As BProp
        Public NewValue As Object
        Public Cancel As Boolean
        Public Sub New(ByVal Prop As BProp, ByVal NewValue As Object, ByRef Cancel As Boolean)
            Me.Prop = Prop
            Me.NewValue = NewValue
            Me.Cancel = Cancel
        End Sub
    End Class

    ''' <summary>
    ''' Value is copied in at construction, so a handler's new value is visible only through this
    ''' object.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("ReadPropertyEventArgs_NET.ReadPropertyEventArgs")> _
    Public NotInheritable Class ReadPropertyEventArgs
        Inherits System.EventArgs
        Public Prop As BProp
        Public Value As Object
        Public Sub New(ByVal Prop As BProp, ByRef Value As Object)
            Me.Prop = Prop
            Me.Value = Value
        End Sub
    End Class

    <System.Runtime.InteropServices.ProgId("EditMemoEventArgs_NET.EditMemoEventArgs")> _
    Public NotInheritable Class EditMemoEventArgs
        Inherits System.EventArgs
        Public Prop As BProp
        Public Sub New(ByVal Prop As BProp)
            Me.Prop = Prop
        End Sub
    End Class

    ''' <summary>
    ''' When Cancel stays False, ButtonClick writes the property's Text into the cell after this
    ''' event.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("ButtonClickEventArgs_NET.ButtonClickEventArgs")> _
    Public NotInheritable Class ButtonClickEventArgs
        Inherits System.EventArgs
        Public Prop As BProp
        Public Cancel As Boolean
        Public Sub New(ByVal pProp As BProp, ByRef pCancel As Boolean)
            Prop = pProp
            Cancel = pCancel
        End Sub
    End Class

    <System.Runtime.InteropServices.ProgId("BeforeColEditEventArgs_NET.BeforeColEditEventArgs")> _
    Public NotInheritable Class BeforeColEditEventArgs
        Inherits System.EventArgs
        Public ColIndex As Short
        Public KeyAscii As Short
        Public Cancel As Boolean
        Public Sub New(ByVal ColIndex As Short, ByVal KeyAscii As Short, ByRef Cancel As Boolean)
            Me.ColIndex = ColIndex
            Me.KeyAscii = KeyAscii
            Me.Cancel = Cancel
        End Sub
    End Class

    ''' <summary>
    ''' Cancel is a Short here, unlike the Boolean Cancel of the other argument classes; all fields
    ''' are copied from the constructor arguments.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("BeforeColUpdateEventArgs_NET.BeforeColUpdateEventArgs")> _
    Public NotInheritable Class BeforeColUpdateEventArgs
        Inherits System.EventArgs
        Public ColIndex As Short
        Public OldValue As Object
        Public Cancel As Short
        Public Sub New(ByVal ColIndex As Short, ByRef OldValue As Object, ByRef Cancel As Short)
            Me.ColIndex = ColIndex
            Me.OldValue = OldValue
            Me.Cancel = Cancel
        End Sub
    End Class

End Class
