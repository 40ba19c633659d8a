''' <summary>
''' Checks two collection rules without any form. The first is the hotkey entry's round trip between
''' a "key code,modifier" value and its "Ctrl+F5" style text. The second is how BTabs orders,
''' reindexes and reselects tabs as they are added and removed.
''' </summary>
Public Class CollectionTests
    <Test> Public Sub HotkeyEntryShowsKeyNamesAndParsesThemBack()
        Dim entry As New BProp With {.PType = BProp.enuPropTypes.eptHotkey}
        entry.Value = "116,2"
        Assert.AreEqual("Ctrl+F5", entry.Text)
        entry.Text = "Ctrl+F5"
        Assert.AreEqual("116,2", entry.Value)
        ' In these pairs Ctrl alone is modifier 2 and Ctrl+Shift is 3, so Shift adds 1.
        entry.Text = "Ctrl+Shift+A"
        Assert.AreEqual("65,3", entry.Value)
        entry.Text = "F5"
        Assert.IsNull(entry.Value)
    End Sub

    <Test> Public Sub TabsKeepTheirOrderAndRemovingTheSelectedSelectsTheMostRecent()
        Dim tabs As New BTabs()
        tabs.Add("B")
        tabs.Add("D")
        tabs.Add("A", BeforeIndex:=1)
        tabs.Add("C", AfterIndex:=2)
        Dim captions As New List(Of String)
        For i As Integer = 1 To tabs.Count
            Assert.AreEqual(i, tabs.ItemByIndex(i).Index)
            captions.Add(tabs.ItemByIndex(i).Caption)
        Next
        Assert.AreEqual({"A", "B", "C", "D"}, captions)
        ' An index past the end removes nothing, and the 1-based indexes stay 1 to 4.
        tabs.Remove(9)
        Assert.AreEqual({1, 2, 3, 4}, {tabs.ItemByIndex(1).Index, tabs.ItemByIndex(2).Index, tabs.ItemByIndex(3).Index, tabs.ItemByIndex(4).Index})

        tabs.ItemByIndex(2).Selected = True
        tabs.ItemByIndex(4).Selected = True
        tabs.ItemByIndex(1).Selected = True
        ' Tabs 2, 4 and 1 were selected in that order, so removing the selected tab 1 passes the
        ' selection to D (now index 3), not to B.
        tabs.Remove(1)
        Assert.AreEqual(3, tabs.Count)
        Assert.AreEqual("D", tabs.ItemByIndex(3).Caption)
        Assert.IsTrue(tabs.ItemByIndex(3).Selected)
        Assert.IsFalse(tabs.ItemByIndex(1).Selected)
    End Sub
End Class
