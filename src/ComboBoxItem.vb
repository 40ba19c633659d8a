''' <summary>
''' Pairs display text with any data value; ToString and the implicit conversion to String both
''' return only the text, which is what list controls show.
''' </summary>
Public Class ComboBoxItem
    Public ItemText As String
    Public ItemData As Object
    
    Public Overrides Function ToString() As String
        Return ItemText
    End Function
        
    Public Shared Widening Operator CType(s As ComboBoxItem) As String
        Return s.ToString()
    End Operator
    
    Public Sub New(Optional pItemText As String = "", Optional pItemData As Object = Nothing)
        On Error Resume Next
        
        ItemText = pItemText
        ItemData = pItemData
    End Sub

End Class
