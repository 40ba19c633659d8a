' Holds BTab objects in an ordered collection with case-insensitive keys. Each tab carries two
' numbers: Index, its position, and Level, a stacking order in which 0 is the selected tab. Tabs
' report changes through Notify_Renamed, which restacks the levels on a selection and then passes
' the notice on as the Notify event. Add and Remove adjust the other tabs so both numbers stay
' without gaps.
Option Compare Text

Imports System.Runtime.InteropServices
Imports Mellaria.SAF.VB6Helper

<ProgId("BTabs_NET.BTabs")>Public Class BTabs
    Implements IEnumerable
    
    Public Event Notify(Index As Integer, ByRef sNotify As String)

    Private mCol As SAFDictionary(Of String, BTab)
    ''' <summary>
    ''' Add copies this value to each tab it creates afterwards; tabs already added keep their
    ''' height.
    ''' </summary>
    Friend WriteOnly Property Height() As Integer
        Set(value As Integer)
            mHeight = value
        End Set
    End Property
    Private mHeight As Integer
    
    Default Public ReadOnly Property Item(Key As String) As BTab
        Get
            Return mCol.Item(Key)
        End Get
    End Property
    
    Public ReadOnly Property ItemByIndex(Index As Integer) As BTab
        Get
            Return mCol.ItemByIndex(Index)
        End Get
    End Property
    
    ''' <summary>
    ''' After tabSelect the selected tab holds Level 0, so FromTop(0) finds it; a level that no tab
    ''' holds gives Nothing.
    ''' </summary>
    Public ReadOnly Property FromTop(iLevel As Integer) As BTab
        Get
            For Each oTab As BTab In mCol.Values
                If iLevel = oTab.Level Then Return oTab
            Next
            Return Nothing
        End Get
    End Property
    
    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property
      
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mCol.GetEnumerator()
    End Function
    
    ''' <summary>
    ''' Option Compare Text makes this match ignore case, and levels change before the event is
    ''' raised, so handlers see the new order.
    ''' </summary>
    Friend Sub Notify_Renamed(ByVal Index As Integer, ByRef sNotify As String)
        Select Case sNotify
            Case "ntfySelected"
                tabSelect(Index)

        End Select
        
        RaiseEvent Notify(Index, sNotify)
        
    End Sub
    
    
    Public Function Add(Caption As String, Optional Key As String = "", Optional BeforeIndex As Integer = -1, Optional AfterIndex As Integer = -1) As BTab
        Dim oTab As New BTab
        Dim lPCount As Integer
        Dim oDTab As BTab
        
        oTab.CB_Tabs = Me
        oTab.Key = Key
        ' A new tab starts behind all the others: with three tabs already present it gets Level 3.
        oTab.Index = mCol.Count + 1
        oTab.Level = mCol.Count
        oTab.Height = mHeight
        
        ' The GUID is used only as the collection key; oTab.Key already holds the blank value that
        ' was passed in.
        If Key = "" Then Key = Guid.NewGuid().ToString()
        
        If BeforeIndex <> -1 Then
            mCol.AddByIndex(Key, oTab, AddPosition.Before, BeforeIndex)
        ElseIf AfterIndex <> -1 Then
            mCol.AddByIndex(Key, oTab, AddPosition.After, AfterIndex)
        Else
            mCol.Add(Key, oTab)
        End If
        
        'renumber the index numbers for keys after
        If BeforeIndex = -1 And AfterIndex = -1 Then
            ' Appending moves no other tab, so only the new one needs its Index; inserting shifts
            ' positions, so every tab is renumbered from 1.
            oTab.Index = mCol.Count
        Else
            For lPCount = 1 To mCol.Count
                oDTab = mCol.ItemByIndex(lPCount)
                oDTab.Index = lPCount
            Next
        End If
        
        Add = oTab
        oTab.Caption = Caption
        oTab = Nothing
    End Function
    
    Public Sub Remove(Index As Integer)
        Dim bSelected As Boolean, iIndex As Integer, lLevel As Integer
        Dim oDTab As BTab, lNextSelected As Integer
        
        On Error Resume Next
        
        oDTab = mCol.ItemByIndex(Index)
        ' An index outside the tabs removes nothing and leaves the others as they are.
        If oDTab Is Nothing Then Exit Sub
        
        With oDTab
            lLevel = .Level
            iIndex = .Index
            bSelected = .Selected
        End With
        
        ' Later tabs move up one place, and tabs behind the removed one come forward one level;
        ' the tab that reaches 0 is the successor. Example: with levels A0, B1, C2, removing the
        ' selected A gives B0 and C1 and selects B.
        For Each oTab As BTab In mCol.Values
            
            With oTab
                If .Index > iIndex Then
                    .Index = .Index - 1
                End If
                If .Level > lLevel Then
                    .Level = .Level - 1
                    If .Level = 0 Then
                        lNextSelected = .Index
                    End If
                End If
            End With
        Next
        
        mCol.RemoveByIndex(Index - 1)
        
        ' When the removed tab was selected, the method ends here after selecting the successor,
        ' so ntfyRemove is raised only for unselected tabs.
        If bSelected Then
            mCol.ItemByIndex(lNextSelected).Selected = True
            Exit Sub
        End If
        
        RaiseEvent Notify(iIndex, "ntfyRemove")
        
        
    End Sub
        
    Public Sub Clear()
        On Error Resume Next
        
        mCol.Clear()
    End Sub
        
    ''' <summary>
    ''' Only tabs in front of the chosen one are pushed back a level. For example, with levels A0,
    ''' B1, C2, selecting C gives C0, A1, B2.
    ''' </summary>
    Private Sub tabSelect(ByRef Index As Integer)
        Dim lSelLevel As Integer
        Dim oDTab As BTab
        
        oDTab = mCol.ItemByIndex(Index)
        lSelLevel = oDTab.Level
        
        For Each oTab As BTab In mCol.Values
            With oTab
                If .Index = Index Then
                    .Level = 0
                    .fSelected = True
                Else
                    If .Level < lSelLevel Then .Level = .Level + 1
                    .fSelected = False
                End If
            End With
        Next
        
    End Sub
        
    Private Sub Class_Initialize_Renamed()
        mCol = New SAFDictionary(Of String, BTab)(StringComparer.OrdinalIgnoreCase)
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        mCol = Nothing
    End Sub
End Class
