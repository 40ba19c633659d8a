''' <summary>
''' Orders ListViewItems by the text of one sub-item column, compared without regard to case, and
''' negates the result when SortOrder is Descending. Any other SortOrder, including the unset
''' default, sorts ascending. If a lookup fails, for example because the column is missing, On Error
''' Resume Next leaves the result at 0, so those items compare as equal.
''' </summary>
Public Class ListViewComparer
    Implements IComparer
    Private ReadOnly col As Integer

    Public Property SortOrder() As System.Windows.Forms.SortOrder

    Public Sub New()
        col = 0
    End Sub

    Public Sub New(ByVal column As Integer)
        col = column
    End Sub

    Public Sub New(ByVal column As Integer, ByVal Sort As Windows.Forms.SortOrder)
        col = column
        Me.SortOrder = Sort
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        On Error Resume Next
        Compare = CaseInsensitiveComparer.Default.Compare(CType(x, ListViewItem).SubItems(Me.col).Text, CType(y, ListViewItem).SubItems(Me.col).Text)
        If Me.SortOrder = Windows.Forms.SortOrder.Descending Then
            Compare = Compare * -1
        End If
    End Function
End Class
