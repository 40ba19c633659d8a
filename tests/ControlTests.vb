''' <summary>
''' Shows each custom control in a form, feeds it mouse events by name through the Mouse helper and
''' checks the resulting layout and state. The controls covered are Tabber2's tab buttons and scroll
''' bar, SplitterCtl's percentage layout, drag, collapse, orientation and fixed-panel clamping, and
''' the SAFI controls following the shared SAFFormBase.FlatStyle. The list, tree and combo helper
''' classes are checked too. FlatStyle is shared static state, so TearDown resets it to Standard
''' along with closing every open form; a failed test could otherwise leave later ones Flat.
''' </summary>
Public Class ControlTests
    <TearDown> Public Sub CloseForms()
        ' The open forms are copied to a list first, because closing a form removes it from
        ' Application.OpenForms while it is being enumerated.
        For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            f.Close()
        Next
        SAFFormBase.FlatStyle = FlatStyle.Standard
    End Sub

    Private Function ShowTabs(ParamArray captions() As String) As Tabber2
        Dim strip As New Tabber2 With {.Width = 300}
        ShowInForm(strip, 400, 100)
        For Each caption As String In captions
            strip.Tabs.Add(caption)
        Next
        ' Refresh and DoEvents process pending layout and paint messages before the caller reads
        ' tab positions.
        strip.Refresh()
        Application.DoEvents()
        Return strip
    End Function

    <Test> Public Sub ClickOnATabSelectsItAndTheButtonsMoveTheFirstShownTab()
        Dim strip As Tabber2 = ShowTabs("One", "Two", "Three", "Four")
        Dim clicked As New List(Of String)
        AddHandler strip.Click, Sub() clicked.Add(strip.SelectedItem.Caption)
        Dim pic As PictureBox = FindChild(Of PictureBox)(strip)
        Dim two As BTab = strip.Tabs.ItemByIndex(2)
        ' The click goes to the middle of tab Two on the inner picture box, and the Click handler
        ' already sees Two as SelectedItem.
        Mouse(pic, "MouseDown", two.Left_Renamed + two.Width \ 2, two.Height \ 2)
        Assert.AreEqual({"Two"}, clicked)
        Assert.AreSame(two, strip.SelectedItem)

        strip.SelectedItem = strip.Tabs.ItemByIndex(4)
        Assert.IsTrue(strip.Tabs.ItemByIndex(4).Selected)
        Assert.IsFalse(two.Selected)

        ' Each button leaves pic.Left at minus the Left of the first shown tab. CmdTop goes back
        ' to 0, CmdRight moves one tab so Two starts at the edge, CmdBottom shows tab 4 first and
        ' CmdLeft steps back to tab 3.
        Mouse(strip.Controls("CmdTop"), "MouseDown", 1, 1)
        Assert.AreEqual(0, pic.Left)
        Mouse(strip.Controls("CmdRight"), "MouseDown", 1, 1)
        Assert.AreEqual(-two.Left_Renamed, pic.Left)
        Mouse(strip.Controls("CmdBottom"), "MouseDown", 1, 1)
        Assert.AreEqual(-strip.Tabs.ItemByIndex(4).Left_Renamed, pic.Left)
        Mouse(strip.Controls("CmdLeft"), "MouseDown", 1, 1)
        Assert.AreEqual(-strip.Tabs.ItemByIndex(3).Left_Renamed, pic.Left)

        ' Removing tabs while the last one is shown first keeps the buttons working.
        Mouse(strip.Controls("CmdBottom"), "MouseDown", 1, 1)
        strip.Tabs.Remove(1)
        strip.Tabs.Remove(1)
        ' With only Three and Four left, one step left from Four reaches the first tab, at Left 0.
        Mouse(strip.Controls("CmdLeft"), "MouseDown", 1, 1)
        Assert.AreEqual(0, pic.Left)
    End Sub

    <Test> Public Sub ScrollBarKeepsMaxAcrossLargeChangeAndLaysOutBesideTheTabs()
        Dim strip As Tabber2 = ShowTabs("One")
        Dim changes As Integer
        AddHandler strip.Change, Sub() changes += 1
        ' Lowering LargeChange after Max is set must not change Max. Value 500 is clamped to the
        ' same 100 as before, so it raises no second Change.
        strip.LargeChange = 10
        strip.Max = 100
        strip.LargeChange = 5
        Assert.AreEqual(100, strip.Max)
        strip.Value = 100
        strip.Value = 500
        Assert.AreEqual(100, strip.Value)
        Assert.AreEqual(1, changes)

        Dim bar As HScrollBar = FindChild(Of HScrollBar)(strip)
        strip.SplitPos = 40
        Assert.AreEqual(40, strip.SplitPos)
        ' The scroll bar lies to the right of the tab area's container, beside the tabs rather
        ' than over them.
        Assert.Greater(bar.Left, FindChild(Of PictureBox)(strip).Parent.Right - 1)
        Dim splitter As SplitterCtl = FindChild(Of SplitterCtl)(strip)
        Dim width As Integer = splitter.Width
        ' VSReserve is taken off the splitter's width: 20 reserved makes it 20 pixels narrower.
        strip.VSReserve = 20
        Assert.AreEqual(width - 20, splitter.Width)
        strip.ScrollBar = False
        Assert.IsFalse(bar.Visible)
    End Sub

    ''' <summary>
    ''' SplitPos is a percentage of the splitter's size, so 25 of a 400-pixel width gives a
    ''' 100-pixel left panel.
    ''' </summary>
    Private Function ShowSplitter(left As Control, right As Control) As SplitterCtl
        Dim splitter As New SplitterCtl With {.Size = New Size(400, 200)}
        splitter.BeginInit()
        splitter.LUPanel = left
        splitter.RDPanel = right
        splitter.SplitPos = 25
        splitter.EndInit()
        ShowInForm(splitter)
        Return splitter
    End Function

    <Test> Public Sub SplitterLaysOutThePanelsAndMovesWithADrag()
        Dim left As New Panel(), right As New Panel()
        Dim splitter As SplitterCtl = ShowSplitter(left, right)
        ' The bar between the panels is 3 pixels wide, so the right panel starts at 103 and takes
        ' the remaining 297.
        Assert.AreEqual(New Rectangle(0, 0, 100, 200), left.Bounds)
        Assert.AreEqual(New Rectangle(103, 0, 297, 200), right.Bounds)

        Dim moved As Integer
        AddHandler splitter.SplitterMoved, Sub() moved += 1
        Dim line As Control = splitter.Controls("SplitLine")
        ' A drag of 100 pixels (x 1 to 101) moves the split from 100 to 200 pixels, which is
        ' SplitPos 50, and raises SplitterMoved once for the whole drag.
        Mouse(line, "MouseDown", 1, 1)
        Mouse(line, "MouseMove", 101, 1)
        Mouse(line, "MouseUp", 101, 1)
        Assert.AreEqual(1, moved)
        Assert.AreEqual(50, splitter.SplitPos)
        Assert.AreEqual(200, left.Width)

        ' Replacing LUPanel takes the old panel out of the splitter's controls.
        splitter.LUPanel = New Panel()
        Assert.IsFalse(splitter.Controls.Contains(left))
    End Sub

    <Test> Public Sub SplitterCollapsesTurnsAndClampsAFixedPanel()
        Dim left As New Panel(), right As New Panel()
        Dim splitter As SplitterCtl = ShowSplitter(left, right)
        splitter.Panel1Collapsed = True
        Assert.IsFalse(left.Visible)
        Assert.AreEqual(New Rectangle(0, 0, 400, 200), right.Bounds)
        splitter.Panel1Collapsed = False

        ' Horizontal applies the same 25 percent to the 200-pixel height: 50 on top, the 3-pixel
        ' bar, then 147 below from 53.
        splitter.Orientation = Orientation.Horizontal
        Assert.AreEqual(New Rectangle(0, 0, 400, 50), left.Bounds)
        Assert.AreEqual(New Rectangle(0, 53, 400, 147), right.Bounds)
        splitter.Orientation = Orientation.Vertical

        ' With Panel1 fixed the left panel is clamped to 20..380 pixels, so 2 percent (8 pixels)
        ' gives 20 and 99 percent (396) gives 380.
        splitter.FixedPanel = FixedPanel.Panel1
        splitter.SplitPos = 2
        Assert.AreEqual(20, left.Width)
        splitter.SplitPos = 99
        Assert.AreEqual(380, left.Width)

        ' With Panel2 fixed, widening 400 to 500 keeps the right panel at 197, so the left becomes
        ' 500 - 3 - 197 = 300 and SplitPos becomes 60. A width of 0 leaves SplitPos alone.
        splitter.FixedPanel = FixedPanel.Panel2
        splitter.SplitPos = 50
        splitter.Width = 500
        Assert.AreEqual(197, right.Width)
        Assert.AreEqual(300, left.Width)
        Assert.AreEqual(60, splitter.SplitPos)
        splitter.Width = 0
        Assert.AreEqual(60, splitter.SplitPos)
    End Sub

    <Test> Public Sub StyledControlsFollowTheSharedFlatStyle()
        ' Each newly created control takes the shared style: Flat gives flat controls and a
        ' FixedSingle text box, and Standard gives Fixed3D.
        SAFFormBase.FlatStyle = FlatStyle.Flat
        Assert.AreEqual({FlatStyle.Flat, FlatStyle.Flat, FlatStyle.Flat, FlatStyle.Flat},
                        {New SAFIButton().FlatStyle, New SAFICheckBox().FlatStyle, New SAFIComboBox().FlatStyle, New SAFIRadioButton().FlatStyle})
        Assert.AreEqual(BorderStyle.FixedSingle, New SAFITextBox().BorderStyle)
        SAFFormBase.FlatStyle = FlatStyle.Standard
        Assert.AreEqual({FlatStyle.Standard, FlatStyle.Standard, FlatStyle.Standard, FlatStyle.Standard},
                        {New SAFIButton().FlatStyle, New SAFICheckBox().FlatStyle, New SAFIComboBox().FlatStyle, New SAFIRadioButton().FlatStyle})
        Assert.AreEqual(BorderStyle.Fixed3D, New SAFITextBox().BorderStyle)
    End Sub

    <Test> Public Sub ComparersSortAndItemsShowTheirText()
        Dim rows() As ListViewItem = {New ListViewItem({"b", "2"}), New ListViewItem({"a", "3"}), New ListViewItem({"c", "1"})}
        ' The sort is by column 1's text, so ascending gives c(1), b(2), a(3) and descending the
        ' reverse.
        Array.Sort(rows, New ListViewComparer(1, SortOrder.Ascending))
        Assert.AreEqual({"c", "b", "a"}, Array.ConvertAll(rows, Function(r) r.Text))
        Array.Sort(rows, New ListViewComparer(1, SortOrder.Descending))
        Assert.AreEqual({"a", "b", "c"}, Array.ConvertAll(rows, Function(r) r.Text))

        Dim folder As New TreeNode("a", {New TreeNode("child")}), leaf As New TreeNode("z")
        Dim nodes() As TreeNode = {folder, leaf, New TreeNode("b")}
        ' Nodes without children sort before nodes with children, by text within each group, so b
        ' and z come before the folder a.
        Array.Sort(nodes, New TreeViewComparer())
        Assert.AreEqual({"b", "z", "a"}, Array.ConvertAll(nodes, Function(n) n.Text))

        Dim combo As New ComboBox()
        combo.Items.Add(New ComboBoxItem("Shown", 42))
        Assert.AreEqual("Shown", combo.GetItemText(combo.Items(0)))
        Assert.AreEqual(42, CType(combo.Items(0), ComboBoxItem).ItemData)
        Assert.AreEqual("", New SAFInputBoxItemProps().ToString())
    End Sub
End Class
