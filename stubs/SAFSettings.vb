' Stand-in for Mellaria.SAF.SAFShared (the sibling library can't be had): only the settings store
' that SAFIForm and SAFFormBase use to save and restore dialog placement. It keeps the values in
' memory for the life of the process.
Namespace SAFShared

    Public Class SAFSettings
        Private ReadOnly mValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' The string stored under key, or defaultValue when none is stored. Setting stores the
        ''' string; defaultValue is not used then.
        ''' </summary>
        Public Property SettingsValue(key As String, defaultValue As Object) As String
            Get
                Dim sValue As String = Nothing
                If mValues.TryGetValue(key, sValue) Then Return sValue
                Return CStr(defaultValue)
            End Get
            Set(value As String)
                mValues(key) = value
            End Set
        End Property
    End Class

End Namespace
