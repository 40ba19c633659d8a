' Stand-in for the data types of Mellaria.SAF.SAFGrid (the sibling grid library can't be had): the
' array, columns, value items, styles, enums and event arguments that PropSheet uses with SGrid.
Namespace SAFGrid

    Public Enum SGridAddNewModeConstants
        AddNewOff
    End Enum

    Public Enum SGridDataModeConstants
        SGridDataVirtual
    End Enum

    Public Enum MarqueeStyleConstants
        LightRowBorders
    End Enum

    ''' <summary>
    ''' Two-dimensional array of rows and columns that a virtual SGrid shows. ReDimArray keeps the
    ''' values that still fit.
    ''' </summary>
    Public Class SGXArray
        Private mValues(-1, -1) As Object

        Public Property Value(row As Integer, col As Integer) As Object
            Get
                Return mValues(row, col)
            End Get
            Set(value As Object)
                mValues(row, col) = value
            End Set
        End Property

        ''' <summary>
        ''' Dimension 1 is the rows, 2 the columns; -1 when empty.
        ''' </summary>
        Public Function UpperBound(dimension As Integer) As Integer
            Return mValues.GetUpperBound(dimension - 1)
        End Function

        Public Function Count(dimension As Integer) As Integer
            Return mValues.GetLength(dimension - 1)
        End Function

        Public Sub ReDimArray(upperRow As Integer, upperCol As Integer)
            Dim newValues(upperRow, upperCol) As Object
            For r As Integer = 0 To Math.Min(upperRow, UpperBound(1))
                For c As Integer = 0 To Math.Min(upperCol, UpperBound(2))
                    newValues(r, c) = mValues(r, c)
                Next
            Next
            mValues = newValues
        End Sub
    End Class

    Public Class SGValueItem
        Public ReadOnly Property Value As Object
        Public ReadOnly Property DisplayValue As Object

        Public Sub New(value As Object, displayValue As Object)
            Me.Value = value
            Me.DisplayValue = displayValue
        End Sub
    End Class

    ''' <summary>
    ''' Values of a column with the text shown for each. With Presentation CheckBox the current
    ''' row's cell is a check box that toggles between the two items; with other items it offers
    ''' their display texts to pick from.
    ''' </summary>
    Public Class SGValueItems
        Implements IEnumerable(Of SGValueItem)

        Public Enum ValueItemsType
            ValueItemsPresentationNormal
            ValueItemsPresentationCheckBox
        End Enum

        Private ReadOnly mItems As New List(Of SGValueItem)
        Public Property Presentation As ValueItemsType
        Public Property Translate As Boolean

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Public Sub Add(value As Object, display As String)
            mItems.Add(New SGValueItem(value, display))
        End Sub

        ''' <summary>
        ''' Removes the items and goes back to the normal presentation.
        ''' </summary>
        Public Sub Clear()
            mItems.Clear()
            Presentation = ValueItemsType.ValueItemsPresentationNormal
        End Sub

        ''' <summary>
        ''' The display text of the item whose value equals value, or value itself when none does.
        ''' </summary>
        Public Function FindDisplayValue(value As Object) As Object
            For Each oItem As SGValueItem In mItems
                If Object.Equals(oItem.Value, value) Then Return oItem.DisplayValue
            Next
            Return value
        End Function

        ''' <summary>
        ''' The item shown as display, or Nothing when none is.
        ''' </summary>
        Friend Function FindValue(display As Object) As SGValueItem
            For Each oItem As SGValueItem In mItems
                If String.Equals(CStr(oItem.DisplayValue), CStr(display), StringComparison.OrdinalIgnoreCase) Then Return oItem
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator(Of SGValueItem) Implements IEnumerable(Of SGValueItem).GetEnumerator
            Return mItems.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A named look for cells. The CellStyle of the fetch-style events starts unnamed and empty;
    ''' the handler picks a style by Name and may set its own BackColor.
    ''' </summary>
    Public Class SGridStyle
        Public Property Name As String
        Public Property BackColor As Color
    End Class

    Public Class SGridStyles
        Private ReadOnly mStyles As New Dictionary(Of String, SGridStyle)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
            Add("Normal", SystemColors.Window)
            Add("Locked", SystemColors.Control)
            Add("Deleted", Color.LightGray)
        End Sub

        Private Sub Add(name As String, backColor As Color)
            mStyles(name) = New SGridStyle With {.Name = name, .BackColor = backColor}
        End Sub

        ''' <summary>
        ''' Adds a style that starts as a copy of basedOn.
        ''' </summary>
        Public Function Add(name As String, basedOn As String) As SGridStyle
            Add(name, Item(basedOn).BackColor)
            Return mStyles(name)
        End Function

        ''' <summary>
        ''' The style of that name, or Normal when there is none.
        ''' </summary>
        Default Public ReadOnly Property Item(name As String) As SGridStyle
            Get
                Dim oStyle As SGridStyle = Nothing
                If name IsNot Nothing AndAlso mStyles.TryGetValue(name, oStyle) Then Return oStyle
                Return mStyles("Normal")
            End Get
        End Property
    End Class

    Public Class SGFetchStyleEventArgs
        Inherits EventArgs
        Public ReadOnly Property ColumnIndex As Integer
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property CellStyle As SGridStyle

        Public Sub New(columnIndex As Integer, rowIndex As Integer, cellStyle As SGridStyle)
            Me.ColumnIndex = columnIndex
            Me.RowIndex = rowIndex
            Me.CellStyle = cellStyle
        End Sub
    End Class

    Public Class SGRowColChangeEventArgs
        Inherits EventArgs
        Public ReadOnly Property Bookmark As Object
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColumnIndex As Integer
        Public ReadOnly Property LastRow As Integer
        Public ReadOnly Property LastCol As Integer

        Public Sub New(bookmark As Object, rowIndex As Integer, columnIndex As Integer, lastRow As Integer, lastCol As Integer)
            Me.Bookmark = bookmark
            Me.RowIndex = rowIndex
            Me.ColumnIndex = columnIndex
            Me.LastRow = lastRow
            Me.LastCol = lastCol
        End Sub
    End Class

    Public Class SGCellValidatingEventArgs
        Inherits EventArgs
        Public ReadOnly Property ColumnIndex As Integer
        Public ReadOnly Property FormattedValue As Object
        Public Property Cancel As Boolean

        Public Sub New(columnIndex As Integer, formattedValue As Object)
            Me.ColumnIndex = columnIndex
            Me.FormattedValue = formattedValue
        End Sub
    End Class

    ''' <summary>
    ''' A button that never takes the focus.
    ''' </summary>
    Public Class SButtonNonSelectable
        Inherits Button

        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub
    End Class

End Namespace
