' Stand-in for Mellaria.SAF.VB6Helper.SAFDictionary and AddPosition (the sibling library can't be
' had): an ordered dictionary as BTabs uses it. ItemByIndex is 1-based, RemoveByIndex 0-based, and
' enumerating it yields the keys in order.
Namespace VB6Helper

    Public Enum AddPosition
        Before
        After
    End Enum

    Public Class SAFDictionary(Of TKey, TValue)
        Implements IEnumerable(Of TKey)

        Private ReadOnly mItems As Dictionary(Of TKey, TValue)
        Private ReadOnly mKeys As New List(Of TKey)

        Public Sub New(comparer As IEqualityComparer(Of TKey))
            mItems = New Dictionary(Of TKey, TValue)(comparer)
        End Sub

        Default Public ReadOnly Property Item(key As TKey) As TValue
            Get
                Return mItems(key)
            End Get
        End Property

        Public ReadOnly Property ItemByIndex(index As Integer) As TValue
            Get
                Return mItems(mKeys(index - 1))
            End Get
        End Property

        Public ReadOnly Property Values As IEnumerable(Of TValue)
            Get
                Return mKeys.ConvertAll(Function(oKey) mItems(oKey))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mKeys.Count
            End Get
        End Property

        Public Sub Add(key As TKey, value As TValue)
            mItems.Add(key, value)
            mKeys.Add(key)
        End Sub

        ''' <summary>
        ''' Inserts before or after the entry at the 1-based index.
        ''' </summary>
        Public Sub AddByIndex(key As TKey, value As TValue, position As AddPosition, index As Integer)
            mItems.Add(key, value)
            mKeys.Insert(If(position = AddPosition.Before, index - 1, index), key)
        End Sub

        Public Sub RemoveByIndex(index As Integer)
            mItems.Remove(mKeys(index))
            mKeys.RemoveAt(index)
        End Sub

        Public Sub Clear()
            mItems.Clear()
            mKeys.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of TKey) Implements IEnumerable(Of TKey).GetEnumerator
            Return mKeys.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
