' The example host: a main form with a grouped property sheet beside a log, a tab strip, and
' buttons that open the field picker and the messages dialog. Every event it gets is logged.
Imports Mellaria.SAF.SAFShared
Imports T = Mellaria.SAF.SAFCompNET.BProp.enuPropTypes

Module Program
    Sub Main()
        Application.EnableVisualStyles()
        ' Settings and the light-box switch are assigned before any form is constructed, so
        ' MainForm and every dialog opened later are created after both are in place.
        SAFFormBase.SharedSettings = New SAFSettings()
        SAFIForm.LightBoxEnabled = True
        Dim main As New MainForm()
        SAFIForm.SAFBaseForm = main
        Application.Run(main)
    End Sub
End Module

Public Class MainForm
    Inherits SAFFormBase

    ''' <summary>
    ''' WithEvents on these fields lets the Handles clauses below attach their handlers; LogBox gets
    ''' no handlers and stays ReadOnly.
    ''' </summary>
    Private WithEvents Sheet As New PropSheet()
    Private WithEvents Splitter As New SplitterCtl()
    Private WithEvents Tabs As New Tabber2()
    Private WithEvents PickButton As New SAFIButton With {.Text = "Pick field...", .Width = 110}
    Private WithEvents MessagesButton As New SAFIButton With {.Text = "Messages...", .Width = 110}
    Private ReadOnly LogBox As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .ReadOnly = True}
    Private ButtonClicks As Integer

    Public Sub New()
        Text = "Mellaria.SAF.SAFCompNET example"
        ClientSize = New Size(760, 480)
        Dim top As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
        top.Controls.AddRange({PickButton, MessagesButton})
        Splitter.BeginInit()
        Splitter.Dock = DockStyle.Fill
        Splitter.SplitterWidth = 4
        Splitter.LUPanel = Sheet
        Splitter.RDPanel = LogBox
        Splitter.SplitPos = 55
        Tabs.Dock = DockStyle.Bottom
        ' WinForms docks controls in reverse collection order, so top and Tabs claim their edges
        ' first and Splitter, at index 0 with Fill, gets the remaining space; in another order the
        ' filled splitter would run under the bar or the strip.
        Controls.AddRange({Splitter, Tabs, top})
        Splitter.EndInit()
        FillSheet()
        For Each caption As String In {"General", "Layout", "Colours", "Advanced"}
            Tabs.Tabs.Add(caption)
        Next
        Tabs.Tabs.ItemByIndex(1).Selected = True
    End Sub

    ''' <summary>
    ''' Adds the entries in order, with two eptGroup entries among them set Expanded, then sets
    ''' CheckBoxColumn and Grouped and calls Refresh once, after every entry exists.
    ''' </summary>
    Private Sub FillSheet()
        AddEntry("grpMain", "Main", T.eptGroup).Expanded = True
        AddEntry("name", "Name", T.eptText).Value = "Example"
        AddEntry("visible", "Visible", T.eptBool).Value = 1
        ' Today has no time part, so ToOADate yields a whole day count and CLng keeps it
        ' unchanged.
        AddEntry("created", "Created", T.eptDate).Value = CLng(Today.ToOADate())
        With AddEntry("size", "Size", T.eptList)
            ' TextArray and ValueArray line up by position here, so Value 2 pairs with Medium.
            .TextArray = {"Small", "Medium", "Large"}
            .ValueArray = {1, 2, 3}
            .Value = 2
        End With
        AddEntry("notes", "Notes", T.eptMemo).Value = "Some notes"
        AddEntry("tree", "Tree", T.eptTree).Value = "root.child"
        AddEntry("array", "Array", T.eptArray).Value = "1;2;3"
        AddEntry("font", "Font", T.eptFont)
        AddEntry("grpMore", "More", T.eptGroup).Expanded = True
        ' LightBlue is not a system colour, so ToOle packs it as red + green times 256 + blue
        ' times 65536: 173 + 55296 + 15073280 = 15128749.
        AddEntry("colour", "Colour", T.eptColor).Value = ColorTranslator.ToOle(Color.LightBlue)
        AddEntry("hotkey", "Hotkey", T.eptHotkey).Value = "116,2"
        With AddEntry("file", "File", T.eptFile)
            .Filter_Renamed = "All files|*.*"
            .Value = "/etc/hostname"
        End With
        AddEntry("time", "Time", T.eptTime).Value = "12:30"
        AddEntry("folder", "Folder", T.eptFolder).Value = "/tmp"
        AddEntry("button", "Button", T.eptButton).Value = "not clicked"
        Sheet.CheckBoxColumn = True
        Sheet.Grouped = True
        Sheet.Refresh()
    End Sub

    ''' <summary>
    ''' PType is set right after Add, and the entry is returned so that callers can set Value,
    ''' Expanded or the arrays on it in the same statement.
    ''' </summary>
    Private Function AddEntry(name As String, caption As String, type As T) As BProp
        Dim entry As BProp = Sheet.Properties.Add(name, caption)
        entry.PType = type
        Return entry
    End Function

    Private Sub Log(line As String)
        Console.WriteLine(line)
        LogBox.AppendText(line & vbCrLf)
    End Sub

    Private Sub Sheet_ChangeProperty(sender As Object, e As PropSheet.ChangePropertyEventArgs) Handles Sheet.ChangeProperty
        ' & treats a Nothing from CStr as empty text, so an entry with no value logs an empty
        ' field instead of failing.
        Log("ChangeProperty " & e.Prop.Name & ": " & CStr(e.Prop.Value) & " -> " & CStr(e.NewValue))
    End Sub

    Private Sub Sheet_PropertyClick(sender As Object, e As PropSheet.PropertyClickEventArgs) Handles Sheet.PropertyClick
        Log("PropertyClick " & e.Prop.Name)
    End Sub

    Private Sub Sheet_ButtonClick(sender As Object, e As PropSheet.ButtonClickEventArgs) Handles Sheet.ButtonClick
        ' The counter rises before the text is built, so the first click writes "clicked 1 times"
        ' into the entry's Value.
        ButtonClicks += 1
        e.Prop.Value = "clicked " & ButtonClicks & " times"
        Log("ButtonClick " & e.Prop.Name)
    End Sub

    Private Sub Sheet_EditMemo(sender As Object, e As PropSheet.EditMemoEventArgs) Handles Sheet.EditMemo
        Log("EditMemo " & e.Prop.Name & ": " & e.Prop.Text)
    End Sub

    Private Sub Tabs_Click(sender As Object, e As EventArgs) Handles Tabs.Click
        Log("Tab Click " & Tabs.SelectedItem.Caption)
    End Sub

    Private Sub Splitter_SplitterMoved(sender As Object, e As EventArgs) Handles Splitter.SplitterMoved
        Log("SplitterMoved " & Splitter.SplitPos)
    End Sub

    Private Sub PickButton_Click(sender As Object, e As EventArgs) Handles PickButton.Click
        ' Using disposes the picker only after its result has been read. Each parent node is added
        ' before any node whose dotted path names it, for example Customer before
        ' Customer.Address, and Customer.Address before City.
        Using picker As New frmFPicker()
            picker.AddNode("Customer", True)
            picker.AddNode("Name", False, "Customer")
            picker.AddNode("Address", True, "Customer")
            picker.AddNode("City", False, "Customer.Address")
            picker.AddNode("Orders", True, "Customer", True)
            picker.AddNode("Total", False, "Customer.Orders")
            picker.AddNode("Date")
            ' FieldName is preset before the dialog opens, and it is logged afterwards only when
            ' Canceled is False.
            picker.FieldName = "Customer.Name"
            picker.ShowDialog()
            Log(If(picker.Canceled, "Picker cancelled", "Picker FieldName " & picker.FieldName))
        End Using
    End Sub

    Private Sub MessagesButton_Click(sender As Object, e As EventArgs) Handles MessagesButton.Click
        Using messages As New frmImpMessagesBase()
            messages.Messages = LogBox.Text
            messages.ShowDialog(Me)
        End Using
    End Sub
End Class
