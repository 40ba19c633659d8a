' Keeps BProp items in a dictionary keyed by name without regard to case, and gives each added
' item a back-reference to this collection. Friend code can raise the Notify event through
' Notify_Renamed.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("BProps_NET.BProps")> Public Class BProps
	Implements System.Collections.IEnumerable

    Private mCol As Dictionary(Of String, BProp)

    Public Event Notify(ByRef sName As String, ByRef sNotify As String)

    ''' <summary>
    ''' Dictionary.Add raises for a Nothing name or one already present in any letter case, such as
    ''' "Size" after "size"; in that case the new BProp is not stored.
    ''' </summary>
    Function Add(ByRef Name As String, ByRef Caption As String,
				 Optional ByRef Visible As Boolean = True) As BProp
        Dim NewMember As BProp = New BProp
        NewMember.CB_Props = Me
		NewMember.Name = Name
		NewMember.Caption = Caption
		NewMember.Visible = Visible
        mCol.Add(Name, NewMember)
        Add = NewMember
        NewMember = Nothing
    End Function

    Default ReadOnly Property Item(ByVal Key As String) As BProp
		Get
            ' Missing or Nothing keys return Nothing instead of raising, so callers must test the
            ' result.
            If Key IsNot Nothing AndAlso mCol.ContainsKey(Key) Then
                Item = mCol(Key)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property

    ''' <summary>
    ''' Enumerates the BProp values, not the keys.
    ''' </summary>
    Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.Values.GetEnumerator()
    End Function

    Sub Remove(ByVal Key As String)
        ' An absent key is ignored, but a Nothing key makes Dictionary.Remove raise.
        mCol.Remove(Key)
    End Sub

    Sub Clear()
        mCol.Clear()
    End Sub

    Friend Sub Notify_Renamed(ByRef sName As String, ByRef sNotify As String)
        RaiseEvent Notify(sName, sNotify)
    End Sub

    Private Sub Class_Initialize_Renamed()
        mCol = New Dictionary(Of String, BProp)(StringComparer.OrdinalIgnoreCase)
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        mCol = Nothing
    End Sub

    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub

End Class
