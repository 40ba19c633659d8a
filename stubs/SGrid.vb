' Stand-in for Mellaria.SAF.SAFGrid.SGrid and SGridColumn (the sibling grid library can't be had):
' a DataGridView in virtual mode over an SGXArray, with the events, properties and methods that
' PropSheet uses. The current row's cell of a column shows a button at its right when the column's
' Button is set, a drop-down of the value items' texts when it has value items, and a check box
' that toggles between the two items when their presentation is CheckBox. A CheckBox column draws
' and toggles a check box in every row, drawn from the array.
Namespace SAFGrid

    Public Class SGrid
        Inherits DataGridView

        Public Event AfterColUpdate(sender As Object, e As DataGridViewCellEventArgs)
        Public Event FetchCellStyle(sender As Object, e As SGFetchStyleEventArgs)
        Public Event FetchRowStyle(sender As Object, e As SGFetchStyleEventArgs)
        Public Event RowColChange(sender As Object, e As SGRowColChangeEventArgs)
        Public Event ButtonClick(sender As Object, e As DataGridViewCellEventArgs)
        Public Event BeforeColUpdate(sender As Object, e As SGCellValidatingEventArgs)
        Public Event BeforeColEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
        Public Event Change(sender As Object, e As EventArgs)

        ' Set by the designer; the stand-in draws and behaves the same whatever they hold.
        Public Property AllowRowSelect As Boolean
        Public Property AlternatingRowStyle As Boolean
        Public Property ColumnFooters As Boolean
        Public Property CellTipsDelay As Integer
        Public Property DataMode As SGridDataModeConstants
        Public Property MarqueeStyle As MarqueeStyleConstants

        Public ReadOnly Property Styles As New SGridStyles
        Public Property AllowUpdate As Boolean = True

        Private Const CELL_BUTTON_WIDTH As Integer = 16
        Private mArray As SGXArray
        Private mLastRow As Integer = -1
        Private mLastCol As Integer = -1
        ' While BeforeColUpdate runs, a column's Text or Value is what the cell is given.
        Private mCommitting As Boolean
        Private mHasOverride As Boolean
        Private mOverride As Object
        Private WithEvents mEditor As TextBox
        Private WithEvents mListMenu As New ContextMenuStrip

        Public WriteOnly Property Array As SGXArray
            Set(value As SGXArray)
                mArray = value
            End Set
        End Property

        Public WriteOnly Property ApproxCount As Integer
            Set(value As Integer)
                RowCount = value
            End Set
        End Property

        Public ReadOnly Property SColumns(index As Integer) As SGridColumn
            Get
                Return TryCast(Columns(index), SGridColumn)
            End Get
        End Property

        Public ReadOnly Property AddNewMode As SGridAddNewModeConstants
            Get
                Return SGridAddNewModeConstants.AddNewOff
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return CurrentCellAddress.Y
            End Get
        End Property

        Public Property Col As Integer
            Get
                Return CurrentCellAddress.X
            End Get
            Set(value As Integer)
                If Row >= 0 Then CurrentCell = Rows(Row).Cells(value)
            End Set
        End Property

        ''' <summary>
        ''' The current row, or Nothing when there is none. Setting Nothing clears the current cell.
        ''' </summary>
        Public Property Bookmark As Object
            Get
                If Row < 0 Then Return Nothing
                Return Row
            End Get
            Set(value As Object)
                If value Is Nothing Then
                    CurrentCell = Nothing
                Else
                    Dim iCol As Integer = Col
                    If iCol < 0 Then iCol = Columns.GetFirstColumn(DataGridViewElementStates.Visible).Index
                    CurrentCell = Rows(CInt(value)).Cells(iCol)
                End If
            End Set
        End Property

        Public Property FirstRow As Integer
            Get
                Return FirstDisplayedScrollingRowIndex
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < RowCount Then FirstDisplayedScrollingRowIndex = value
            End Set
        End Property

        Public Property RowHeight As Integer
            Get
                Return RowTemplate.Height
            End Get
            Set(value As Integer)
                RowTemplate.Height = value
                For Each oRow As DataGridViewRow In Rows
                    oRow.Height = value
                Next
            End Set
        End Property

        Public ReadOnly Property VScrollWidth As Integer
            Get
                Return If(VerticalScrollBar.Visible, VerticalScrollBar.Width, 0)
            End Get
        End Property

        Public ReadOnly Property DataChanged As Boolean
            Get
                Return IsCurrentCellDirty OrElse (IsEditing() AndAlso mEditor.Text <> CStr(CellValue(Row, Col)))
            End Get
        End Property

        ''' <summary>
        ''' The editor's text while a cell is edited, else the current cell's.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                If IsEditing() Then Return mEditor.Text
                If Row < 0 OrElse mArray Is Nothing Then Return ""
                Return CStr(mArray.Value(Row, Col))
            End Get
            Set(value As String)
                If IsEditing() Then
                    mEditor.Text = value
                Else
                    SetColumnValue(Col, value)
                End If
            End Set
        End Property

        Public Property SelStart As Integer
            Get
                Return If(IsEditing(), mEditor.SelectionStart, 0)
            End Get
            Set(value As Integer)
                If IsEditing() Then mEditor.SelectionStart = value
            End Set
        End Property

        Public Property SelLength As Integer
            Get
                Return If(IsEditing(), mEditor.SelectionLength, 0)
            End Get
            Set(value As Integer)
                If IsEditing() Then mEditor.SelectionLength = value
            End Set
        End Property

        Public ReadOnly Property SelText As String
            Get
                Return If(IsEditing(), mEditor.SelectedText, "")
            End Get
        End Property

        Public WriteOnly Property EditActive As Boolean
            Set(value As Boolean)
                If value AndAlso Not IsCurrentCellInEditMode Then
                    BeginEdit(False)
                ElseIf Not value AndAlso IsCurrentCellInEditMode Then
                    EndEdit()
                End If
            End Set
        End Property

        Private Function IsEditing() As Boolean
            Return IsCurrentCellInEditMode AndAlso mEditor IsNot Nothing
        End Function

        ''' <summary>
        ''' Gives the current row's cell of a column a new value. Called while BeforeColUpdate runs,
        ''' the value replaces the edited one.
        ''' </summary>
        Friend Sub SetColumnValue(iCol As Integer, value As Object)
            If mCommitting Then
                mOverride = value
                mHasOverride = True
            ElseIf Row >= 0 AndAlso mArray IsNot Nothing Then
                mArray.Value(Row, iCol) = value
                If IsEditing() AndAlso iCol = Col Then mEditor.Text = CStr(value)
                InvalidateCell(iCol, Row)
            End If
        End Sub

        ''' <summary>
        ''' Row is counted from FirstRow; -1 for a point on no cell.
        ''' </summary>
        Public Sub CellContaining(x As Integer, y As Integer, ByRef row As Integer, ByRef col As Integer)
            Dim oHit As HitTestInfo = HitTest(x, y)
            row = If(oHit.RowIndex < 0, -1, oHit.RowIndex - FirstRow)
            col = oHit.ColumnIndex
        End Sub

        ''' <summary>
        ''' Commits a pending edit.
        ''' </summary>
        Public Sub UpdateData()
            If IsCurrentCellInEditMode Then EndEdit()
        End Sub

        ''' <summary>
        ''' Reads every cell again from the array, the editor's too unless it holds a change.
        ''' </summary>
        Public Sub RefreshData()
            If IsCurrentCellInEditMode AndAlso Not IsCurrentCellDirty Then
                EndEdit()
                If EditMode = DataGridViewEditMode.EditOnEnter Then BeginEdit(True)
            End If
            Invalidate()
        End Sub

        Public Sub ReBind()
            RefreshData()
        End Sub

        ''' <summary>
        ''' Nothing for the current row.
        ''' </summary>
        Public Sub RefetchRow(row As Object)
            Dim iRow As Integer = If(row Is Nothing, Me.Row, CInt(row))
            If iRow >= 0 AndAlso iRow < RowCount Then InvalidateRow(iRow)
        End Sub

        ''' <summary>
        ''' -1 for all columns.
        ''' </summary>
        Public Sub RefetchCol(col As Integer)
            If col < 0 Then Invalidate() Else InvalidateColumn(col)
        End Sub

        Public Sub RefreshEditorStyle()
            If IsCurrentCellInEditMode AndAlso EditingControl IsNot Nothing Then EditingControl.BackColor = FetchBackColor(Row, Col)
        End Sub

        ''' <summary>
        ''' The back colour that FetchRowStyle, then FetchCellStyle for a FetchStyle column, pick.
        ''' </summary>
        Private Function FetchBackColor(iRow As Integer, iCol As Integer) As Color
            Dim oStyle As New SGridStyle
            RaiseEvent FetchRowStyle(Me, New SGFetchStyleEventArgs(iCol, iRow, oStyle))
            If SColumns(iCol) IsNot Nothing AndAlso SColumns(iCol).FetchStyle Then
                RaiseEvent FetchCellStyle(Me, New SGFetchStyleEventArgs(iCol, iRow, oStyle))
            End If
            Return If(oStyle.BackColor.IsEmpty, Styles(oStyle.Name).BackColor, oStyle.BackColor)
        End Function

        Protected Overrides Sub OnColumnAdded(e As DataGridViewColumnEventArgs)
            MyBase.OnColumnAdded(e)
            If TypeOf e.Column Is DataGridViewImageColumn Then e.Column.DefaultCellStyle.NullValue = Nothing
        End Sub

        Protected Overrides Sub OnCellValueNeeded(e As DataGridViewCellValueEventArgs)
            MyBase.OnCellValueNeeded(e)
            e.Value = CellValue(e.RowIndex, e.ColumnIndex)
        End Sub

        ''' <summary>
        ''' The array's value of a cell, or Nothing outside the array.
        ''' </summary>
        Private Function CellValue(iRow As Integer, iCol As Integer) As Object
            If mArray Is Nothing OrElse iRow > mArray.UpperBound(1) OrElse iCol > mArray.UpperBound(2) Then Return Nothing
            Return mArray.Value(iRow, iCol)
        End Function

        Protected Overrides Sub OnCellValuePushed(e As DataGridViewCellValueEventArgs)
            MyBase.OnCellValuePushed(e)
            ' Ending an edit pushes the value even when it was not changed.
            Dim oldValue As Object = CellValue(e.RowIndex, e.ColumnIndex)
            If Object.Equals(e.Value, oldValue) OrElse CStr(e.Value) = CStr(oldValue) Then Exit Sub
            CommitValue(e.RowIndex, e.ColumnIndex, e.Value)
        End Sub

        ''' <summary>
        ''' Raises BeforeColUpdate with the cell's text; unless a handler cancels, the array takes
        ''' the value (a check box column's Boolean, else the text) and AfterColUpdate follows.
        ''' </summary>
        Private Sub CommitValue(iRow As Integer, iCol As Integer, value As Object)
            Dim oCol As SGridColumn = SColumns(iCol)
            Dim formatted As Object = value
            If oCol IsNot Nothing AndAlso oCol.ValueItems.Translate Then formatted = oCol.ValueItems.FindDisplayValue(value)
            Dim e As New SGCellValidatingEventArgs(iCol, CStr(formatted))
            mHasOverride = False
            mCommitting = True
            Try
                RaiseEvent BeforeColUpdate(Me, e)
            Finally
                mCommitting = False
            End Try
            If Not e.Cancel AndAlso mArray IsNot Nothing Then
                If mHasOverride Then
                    mArray.Value(iRow, iCol) = mOverride
                Else
                    mArray.Value(iRow, iCol) = If(oCol IsNot Nothing AndAlso oCol.CheckBox, value, CStr(formatted))
                End If
                RaiseEvent AfterColUpdate(Me, New DataGridViewCellEventArgs(iCol, iRow))
            End If
            If iRow < RowCount Then InvalidateRow(iRow)
        End Sub

        Protected Overrides Sub OnCurrentCellChanged(e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            If Row = mLastRow AndAlso Col = mLastCol Then Exit Sub
            Dim args As New SGRowColChangeEventArgs(Bookmark, Row, Col, mLastRow, mLastCol)
            mLastRow = Row
            mLastCol = Col
            RaiseEvent RowColChange(Me, args)
        End Sub

        Protected Overrides Sub OnCellBeginEdit(e As DataGridViewCellCancelEventArgs)
            Dim oCol As SGridColumn = SColumns(e.ColumnIndex)
            If Not AllowUpdate OrElse (oCol IsNot Nothing AndAlso (oCol.Locked OrElse oCol.IsCheckPresentation)) Then e.Cancel = True
            If Not e.Cancel Then RaiseEvent BeforeColEdit(Me, e)
            mEditor = Nothing
            MyBase.OnCellBeginEdit(e)
        End Sub

        Protected Overrides Sub OnEditingControlShowing(e As DataGridViewEditingControlShowingEventArgs)
            MyBase.OnEditingControlShowing(e)
            mEditor = TryCast(e.Control, TextBox)
        End Sub

        Private Sub mEditor_TextChanged(sender As Object, e As EventArgs) Handles mEditor.TextChanged
            If IsCurrentCellInEditMode Then RaiseEvent Change(Me, EventArgs.Empty)
        End Sub

        ' The editor's keys reach the grid's key events.
        Private Sub mEditor_KeyDown(sender As Object, e As KeyEventArgs) Handles mEditor.KeyDown
            OnKeyDown(e)
        End Sub

        Private Sub mEditor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles mEditor.KeyPress
            OnKeyPress(e)
        End Sub

        Private Sub mEditor_KeyUp(sender As Object, e As KeyEventArgs) Handles mEditor.KeyUp
            OnKeyUp(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Space AndAlso Col >= 0 AndAlso SColumns(Col) IsNot Nothing AndAlso SColumns(Col).IsCheckPresentation Then ToggleCheck()
        End Sub

        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            If e.RowIndex >= 0 AndAlso SColumns(e.ColumnIndex) IsNot Nothing Then e.CellStyle.BackColor = FetchBackColor(e.RowIndex, e.ColumnIndex)
        End Sub

        Protected Overrides Sub OnDataError(displayErrorDialogIfNoHandler As Boolean, e As DataGridViewDataErrorEventArgs)
            e.ThrowException = False
        End Sub

        ''' <summary>
        ''' The part of the current row's cell that the cell button or drop-down takes, or an empty
        ''' rectangle.
        ''' </summary>
        Friend Function CellButtonBounds(iRow As Integer, iCol As Integer, cellBounds As Rectangle) As Rectangle
            Dim oCol As SGridColumn = SColumns(iCol)
            If iRow <> Row OrElse oCol Is Nothing OrElse oCol.IsCheckPresentation Then Return Rectangle.Empty
            If Not oCol.Button AndAlso Not oCol.hasValueItems Then Return Rectangle.Empty
            Return New Rectangle(cellBounds.Right - CELL_BUTTON_WIDTH - 1, cellBounds.Top, CELL_BUTTON_WIDTH, cellBounds.Height - 1)
        End Function

        Protected Overrides Sub OnCellPainting(e As DataGridViewCellPaintingEventArgs)
            MyBase.OnCellPainting(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            Dim oCol As SGridColumn = SColumns(e.ColumnIndex)
            If oCol Is Nothing OrElse (e.RowIndex <> Row AndAlso Not oCol.CheckBox) Then Exit Sub
            If oCol.IsCheckPresentation Then
                e.PaintBackground(e.CellBounds, True)
                Dim state As ButtonState = If(IsChecked(e.RowIndex, e.ColumnIndex), ButtonState.Checked, ButtonState.Normal)
                ControlPaint.DrawCheckBox(e.Graphics, e.CellBounds.Left + 3, e.CellBounds.Top + (e.CellBounds.Height - 13) \ 2, 13, 13, state)
                e.Handled = True
                Exit Sub
            End If
            Dim oButton As Rectangle = CellButtonBounds(e.RowIndex, e.ColumnIndex, e.CellBounds)
            If oButton.IsEmpty Then Exit Sub
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            If oCol.Button Then
                ControlPaint.DrawButton(e.Graphics, oButton, ButtonState.Normal)
                TextRenderer.DrawText(e.Graphics, "...", Font, oButton, SystemColors.ControlText)
            Else
                ControlPaint.DrawComboButton(e.Graphics, oButton, ButtonState.Normal)
            End If
            e.Handled = True
        End Sub

        Protected Overrides Sub OnCellMouseClick(e As DataGridViewCellMouseEventArgs)
            MyBase.OnCellMouseClick(e)
            If e.RowIndex <> Row OrElse e.ColumnIndex <> Col OrElse e.Button <> MouseButtons.Left Then Exit Sub
            Dim oCol As SGridColumn = SColumns(e.ColumnIndex)
            If oCol Is Nothing Then Exit Sub
            If oCol.IsCheckPresentation Then
                ToggleCheck()
                Exit Sub
            End If
            Dim oCell As Rectangle = GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
            Dim oButton As Rectangle = CellButtonBounds(e.RowIndex, e.ColumnIndex, oCell)
            If oButton.IsEmpty OrElse Not oButton.Contains(oCell.Left + e.X, oCell.Top + e.Y) Then Exit Sub
            If oCol.Button Then
                RaiseEvent ButtonClick(Me, New DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex))
            ElseIf AllowUpdate AndAlso Not oCol.Locked Then
                mListMenu.Items.Clear()
                For Each oItem As SGValueItem In oCol.ValueItems
                    mListMenu.Items.Add(CStr(oItem.DisplayValue))
                Next
                mListMenu.Show(Me, New Point(oCell.Left, oCell.Bottom))
            End If
        End Sub

        ''' <summary>
        ''' A text picked from the drop-down is edited into the cell and committed.
        ''' </summary>
        Private Sub mListMenu_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles mListMenu.ItemClicked
            If IsEditing() Then
                mEditor.Text = e.ClickedItem.Text
                EndEdit()
            ElseIf Row >= 0 Then
                CommitValue(Row, Col, e.ClickedItem.Text)
            End If
        End Sub

        ''' <summary>
        ''' Commits the other item's text (a CheckBox column's other Boolean) to the current check
        ''' box cell, unless BeforeColEdit refuses it.
        ''' </summary>
        Private Sub ToggleCheck()
            If Not AllowUpdate OrElse Row < 0 Then Exit Sub
            Dim e As New DataGridViewCellCancelEventArgs(Col, Row)
            RaiseEvent BeforeColEdit(Me, e)
            If e.Cancel Then Exit Sub
            Dim bChecked As Boolean = IsChecked(Row, Col)
            CommitValue(Row, Col, If(SColumns(Col).CheckBox, Not bChecked, SColumns(Col).ValueItems.FindDisplayValue(Not bChecked)))
        End Sub

        ''' <summary>
        ''' Whether a check box cell holds the True item (a CheckBox column's True).
        ''' </summary>
        Private Function IsChecked(iRow As Integer, iCol As Integer) As Boolean
            Dim value As Object = CellValue(iRow, iCol)
            If TypeOf value Is Boolean Then Return CBool(value)
            Dim oItem As SGValueItem = SColumns(iCol).ValueItems.FindValue(value)
            Return oItem IsNot Nothing AndAlso CBool(oItem.Value)
        End Function
    End Class

    ''' <summary>
    ''' A text cell whose editor leaves room for the cell button or drop-down.
    ''' </summary>
    Public Class SGridCell
        Inherits DataGridViewTextBoxCell

        Public Overrides Sub PositionEditingControl(setLocation As Boolean, setSize As Boolean, cellBounds As Rectangle, cellClip As Rectangle, cellStyle As DataGridViewCellStyle, singleVerticalBorderAdded As Boolean, singleHorizontalBorderAdded As Boolean, isFirstDisplayedColumn As Boolean, isFirstDisplayedRow As Boolean)
            Dim oButton As Rectangle = CType(DataGridView, SGrid).CellButtonBounds(DataGridView.CurrentCellAddress.Y, ColumnIndex, cellBounds)
            If Not oButton.IsEmpty Then cellBounds.Width = oButton.Left - cellBounds.Left
            MyBase.PositionEditingControl(setLocation, setSize, cellBounds, cellClip, cellStyle, singleVerticalBorderAdded, singleHorizontalBorderAdded, isFirstDisplayedColumn, isFirstDisplayedRow)
        End Sub
    End Class

    Public Class SGridColumn
        Inherits DataGridViewColumn

        Private mButton As Boolean
        Public Property Locked As Boolean
        Public Property FetchStyle As Boolean
        Public ReadOnly Property ValueItems As New SGValueItems

        Public Sub New()
            MyBase.New(New SGridCell())
            SortMode = DataGridViewColumnSortMode.NotSortable
        End Sub

        ''' <summary>
        ''' Every cell of the column is a check box.
        ''' </summary>
        Public Property CheckBox As Boolean

        Public Property Button As Boolean
            Get
                Return mButton
            End Get
            Set(value As Boolean)
                mButton = value
                If DataGridView IsNot Nothing Then DataGridView.InvalidateColumn(Index)
            End Set
        End Property

        Public ReadOnly Property hasValueItems As Boolean
            Get
                Return ValueItems.Count > 0
            End Get
        End Property

        Friend ReadOnly Property IsCheckPresentation As Boolean
            Get
                Return CheckBox OrElse ValueItems.Presentation = SGValueItems.ValueItemsType.ValueItemsPresentationCheckBox
            End Get
        End Property

        Public WriteOnly Property Value As Object
            Set(value As Object)
                CType(DataGridView, SGrid).SetColumnValue(Index, value)
            End Set
        End Property

        Public WriteOnly Property Text As String
            Set(value As String)
                CType(DataGridView, SGrid).SetColumnValue(Index, value)
            End Set
        End Property

        Public WriteOnly Property Alignment As DataGridViewContentAlignment
            Set(value As DataGridViewContentAlignment)
                DefaultCellStyle.Alignment = value
            End Set
        End Property
    End Class

End Namespace
