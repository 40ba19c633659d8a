Imports System.Globalization
Imports Mellaria.SAF.SAFGrid
Imports T = Mellaria.SAF.SAFCompNET.BProp.enuPropTypes

Public Class PropSheetTests
    Private Sheet As PropSheet
    Private Grid As SGrid
    Private Host As Form
    Private Changes As List(Of String)

    <SetUp> Public Sub ShowSheet()
        ' The invariant culture fixes the date texts and separators that the tests compare, such
        ' as "07/04/" and MM/dd/yyyy.
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Sheet = New PropSheet With {.Dock = DockStyle.Fill}
        Changes = New List(Of String)
        ' Each ChangeProperty is logged as "name=new value", so a cancelled or refused edit shows
        ' up as a missing entry.
        AddHandler Sheet.ChangeProperty, Sub(s, e) Changes.Add(e.Prop.Name & "=" & CStr(e.NewValue))
        Add("text", T.eptText, "abc")
        Add("bool", T.eptBool, 1)
        ' The list shows the TextArray item paired with its ValueArray value: 2 shows "Green", and
        ' picking "Red" stores 1.
        With Add("list", T.eptList, Nothing)
            .TextArray = {"Red", "Green"}
            .ValueArray = {1, 2}
            .Value = 2
        End With
        Add("date", T.eptDate, 45000)
        Add("hotkey", T.eptHotkey, "116,2")
        Add("button", T.eptButton, "none")
        ' The six entries become rows 0 to 5 in the order added, and the grid is the sheet's first
        ' child control.
        Host = ShowInForm(Sheet)
        Sheet.Refresh()
        Grid = CType(Sheet.Controls(0), SGrid)
        Application.DoEvents()
    End Sub

    <TearDown> Public Sub CloseSheet()
        Host.Close()
    End Sub

    Private Function Add(name As String, type As T, value As Object) As BProp
        Dim entry As BProp = Sheet.Properties.Add(name, name)
        entry.PType = type
        entry.Value = value
        Return entry
    End Function

    Private Function ValueText(row As Integer) As String
        ' Column 3 holds the value text and column 2 the caption. Columns 0 and 1 take the group
        ' expander and the check box in the tests that use them.
        Return CStr(Grid.Rows(row).Cells(3).FormattedValue)
    End Function

    ''' <summary>
    ''' Moves to the entry's value cell, which starts its editor.
    ''' </summary>
    Private Sub EditRow(row As Integer)
        Grid.CurrentCell = Grid.Rows(row).Cells(3)
        Application.DoEvents()
    End Sub

    Private Sub ClickCell(col As Integer, row As Integer)
        Dim cell As Rectangle = Grid.GetCellDisplayRectangle(col, row, False)
        Click(Grid, cell.X + 3, cell.Y + 3)
    End Sub

    <Test> Public Sub EntriesShowTheirTexts()
        Assert.AreEqual(6, Grid.RowCount)
        Assert.AreEqual("list", CStr(Grid.Rows(2).Cells(2).FormattedValue))
        Assert.AreEqual({"abc", "Yes", "Green", CStr(Date.FromOADate(45000)), "Ctrl+F5"},
                        {ValueText(0), ValueText(1), ValueText(2), ValueText(3), ValueText(4)})
    End Sub

    <Test> Public Sub EditingRaisesChangePropertyAndACancelKeepsTheOldValue()
        EditRow(2)
        TypeText(Grid.EditingControl, "Red")
        ' Moving to another row commits the typed text: "Red" is turned back into 1, one change is
        ' reported, and SelectedItem follows the grid row.
        EditRow(0)
        Assert.AreEqual(1, Sheet.Properties("list").Value)
        Assert.AreEqual("text", Sheet.SelectedItem.Name)
        Assert.AreEqual({"list=1"}, Changes)

        ' This handler runs after the logging one and cancels, so the sheet keeps and shows the
        ' old "abc" again.
        AddHandler Sheet.ChangeProperty, Sub(s, e) e.Cancel = True
        TypeText(Grid.EditingControl, "xyz")
        EditRow(1)
        Application.DoEvents()
        Assert.AreEqual("abc", Sheet.Properties("text").Value)
        Assert.AreEqual("abc", ValueText(0))
    End Sub

    <Test> Public Sub YesNoEntryTogglesAndLockedEntryRefusesEditing()
        EditRow(1)
        Grid.Focus()
        ' Space on the Yes/No entry flips its value 1 to 0 and its text to "No".
        Raise(Grid, "KeyDown", New KeyEventArgs(Keys.Space))
        Assert.AreEqual(0, Sheet.Properties("bool").Value)
        Assert.AreEqual("No", ValueText(1))

        ' Selecting a locked entry moves the grid to its row but starts no editor, and locking the
        ' whole sheet stops editing on every row.
        Sheet.Properties("text").Locked = True
        Sheet.SelectedItem = Sheet.Properties("text")
        Assert.AreEqual(0, Grid.Row)
        Assert.IsFalse(Grid.IsCurrentCellInEditMode)
        Sheet.Locked = True
        EditRow(4)
        Assert.IsFalse(Grid.IsCurrentCellInEditMode)
    End Sub

    <Test> Public Sub UnparsableHotkeyIsRefused()
        EditRow(4)
        ' Text that names no known key is refused: the value stays "116,2" and no change is
        ' raised.
        TypeText(Grid.EditingControl, "Ctrl+Nothing")
        EditRow(0)
        Assert.AreEqual("116,2", Sheet.Properties("hotkey").Value)
        Assert.IsEmpty(Changes)
    End Sub

    <Test> Public Sub GroupsCollapseExpandAndPassTheirCheckToTheirItems()
        ' The group and its item are rows 6 and 7. Grouped starts the group collapsed, leaving 7
        ' rows, and a click in column 0 of its row expands it to 8.
        Dim group As BProp = Sheet.Properties.Add("group", "Group")
        group.PType = T.eptGroup
        Sheet.Properties.Add("inner", "Inner").PType = T.eptText
        Sheet.CheckBoxColumn = True
        Sheet.Grouped = True
        Application.DoEvents()
        Assert.AreEqual(7, Grid.RowCount, "collapsed")
        ClickCell(0, 6)
        Assert.AreEqual(8, Grid.RowCount, "expanded")
        Assert.AreEqual("Inner", CStr(Grid.Rows(7).Cells(2).FormattedValue))

        Dim veto As Boolean = True
        AddHandler Sheet.ChangeProperty, Sub(s, e) e.Cancel = veto
        ' The first click is vetoed, so the group stays unchecked. The second click checks the
        ' group and passes the check to its item and that item's check cell.
        ClickCell(1, 6)
        Assert.IsFalse(group.Checked)
        Assert.AreEqual(False, Grid.Rows(6).Cells(1).Value)
        veto = False
        ClickCell(1, 6)
        Assert.IsTrue(Sheet.Properties("inner").Checked)
        Assert.AreEqual(True, Grid.Rows(7).Cells(1).Value)
    End Sub

    <Test> Public Sub OneClickOnAnEntrysCheckCellTogglesItOnce()
        ' Each click on the check cell toggles the entry once and raises one change, two in all.
        Sheet.CheckBoxColumn = True
        For Each expected As Boolean In {True, False}
            ClickCell(1, 2)
            Assert.AreEqual(expected, Sheet.Properties("list").Checked)
            Assert.AreEqual(expected, Grid.Rows(2).Cells(1).Value)
        Next
        Assert.AreEqual(2, Changes.Count)
    End Sub

    <Test> Public Sub CellButtonRaisesButtonClickAndShowsTheNewText()
        Dim clicks As Integer
        AddHandler Sheet.ButtonClick, Sub(s, e)
                                          clicks += 1
                                          e.Prop.Value = "clicked " & clicks
                                      End Sub
        EditRow(5)
        Dim cell As Rectangle = Grid.GetCellDisplayRectangle(3, 5, False)
        ' A click 5 pixels from the right edge of the value cell raises ButtonClick. The handler's
        ' new value shows at once in the editor and the cell, and F4 raises it again.
        Raise(Grid, "CellMouseClick", New DataGridViewCellMouseEventArgs(3, 5, cell.Width - 5, 5, New MouseEventArgs(MouseButtons.Left, 1, cell.Right - 5, cell.Top + 5, 0)))
        Assert.AreEqual("clicked 1", Grid.Text)
        Assert.AreEqual("clicked 1", ValueText(5))
        Raise(Grid, "KeyDown", New KeyEventArgs(Keys.F4))
        Assert.AreEqual("clicked 2", Grid.Text)

        Add("colour", T.eptColor, 255)
        Sheet.Refresh()
        EditRow(6)
        ' F4 on a colour entry opens a dialog, which is cancelled here, so 255 stays and no change
        ' is reported.
        CancelNextDialog()
        Raise(Grid, "KeyDown", New KeyEventArgs(Keys.F4))
        Assert.AreEqual(255, Sheet.Properties("colour").Value)
        Assert.IsEmpty(Changes)
    End Sub

    <Test> Public Sub DateTypingFillsInSeparatorsAndCtrlDGivesToday()
        EditRow(3)
        ' Typing day and month digits fills in the separators. Ctrl+D (character 4) replaces the
        ' text with today's date in MM/dd/yyyy form.
        TypeText(Grid.EditingControl, "0704")
        StringAssert.StartsWith("07/04/", Grid.Text)
        TypeText(Grid.EditingControl, ChrW(4))
        Assert.AreEqual(Today.ToString("MM/dd/yyyy"), Grid.Text)
    End Sub
End Class
