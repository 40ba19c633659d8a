
''' <summary>
''' Tests the modal dialog handling against a plain form shown in SetUp and set as
''' SAFIForm.SAFBaseForm. The checks cover the light box over the owner, the ownership of nested
''' dialogs and their font scaling, SAFFormBase's background colour and close-from-code flag, the
''' messages dialog, and the field picker's tree, preselection and OK/Cancel. ShowDialog blocks
''' until the dialog closes, so each check runs from the dialog's Shown event and must close the
''' dialog itself. TearDown clears SAFBaseForm and LightBoxEnabled, which are shared, so they don't
''' carry over to other tests.
''' </summary>
Public Class DialogTests
    Private BaseForm As Form

    <SetUp> Public Sub ShowBaseForm()
        BaseForm = New Form()
        BaseForm.Show()
        SAFIForm.SAFBaseForm = BaseForm
    End Sub

    <TearDown> Public Sub CloseBaseForm()
        SAFIForm.SAFBaseForm = Nothing
        SAFIForm.LightBoxEnabled = False
        BaseForm.Close()
    End Sub

    ''' <summary>
    ''' Shows the dialog modally and runs whileShown once it is on screen.
    ''' </summary>
    Private Sub ShowDialog(dialog As SAFIForm, whileShown As Action)
        AddHandler dialog.Shown, Sub() whileShown()
        dialog.ShowDialog()
    End Sub

    Private Function LightBoxes() As Integer
        ' Counts light boxes still open anywhere in the application, to check that none outlives
        ' its dialog.
        Return Application.OpenForms.OfType(Of LightBoxForm)().Count()
    End Function

    <Test> Public Sub LightBoxLiesOverTheOwnerWhileADialogIsOpen()
        SAFIForm.LightBoxEnabled = True
        Dim whileOpen As LightBoxForm = Nothing
        Dim dialog As New SAFIForm()
        ShowDialog(dialog, Sub()
                               ' The light box is looked up while the dialog is open, as an owned
                               ' form of the base form.
                               whileOpen = BaseForm.OwnedForms.OfType(Of LightBoxForm)().FirstOrDefault()
                               dialog.Close()
                           End Sub)
        ' DoEvents processes the messages left after the dialog closes, before the light box's
        ' bounds, dialog and count are checked.
        Application.DoEvents()
        Assert.IsNotNull(whileOpen)
        Assert.AreEqual(BaseForm.Bounds, whileOpen.Bounds)
        Assert.AreSame(dialog, whileOpen.Dialog)
        Assert.AreEqual(0, LightBoxes())
    End Sub

    <Test> Public Sub DialogIsOwnedByTheInnermostModalForm()
        Dim outer As New SAFIForm(), inner As New SAFIForm()
        Dim innerOwner As Form = Nothing
        ' A child in the base font's family but at another size keeps its size relative to the form.
        BaseForm.Font = New Font(outer.Font.FontFamily, outer.Font.Size * 2)
        Dim label As New Label With {.Font = New Font(outer.Font.FontFamily, outer.Font.Size * 3)}
        outer.Controls.Add(label)
        ' The inner dialog is shown from within the outer one's Shown handler. At that point the
        ' outer dialog is the innermost modal form and becomes the inner one's owner, while the
        ' base form owns the outer one.
        ShowDialog(outer, Sub()
                              ShowDialog(inner, Sub()
                                                    innerOwner = inner.Owner
                                                    inner.Close()
                                                End Sub)
                              outer.Close()
                          End Sub)
        Assert.AreSame(outer, innerOwner)
        Assert.AreSame(BaseForm, outer.Owner)
        ' With a default size s, the base font is 2s and the label 3s. After showing, the label is
        ' 6s, three times the base font.
        Assert.AreEqual(BaseForm.Font.Size * 3, label.Font.Size, 0.01)
    End Sub

    <Test> Public Sub FormBaseTakesBackgroundColorAndTellsACloseFromCode()
        Dim form As New SAFFormBase()
        ' BackgroundColor is shared and given as an OLE colour number. It is set after the form is
        ' built but before Show, and the shown form still takes it.
        SAFFormBase.BackgroundColor = ColorTranslator.ToOle(Color.Red)
        Dim closedFromCode As New List(Of Boolean)
        ' The first close is cancelled so the form can be closed a second time. Close on the
        ' SAFFormBase reference reports IsClosedFromCode True, and the same call through a
        ' Form-typed reference reports False.
        AddHandler form.FormClosing, Sub(s, e)
                                         closedFromCode.Add(form.IsClosedFromCode)
                                         e.Cancel = closedFromCode.Count = 1
                                     End Sub
        form.Show()
        Assert.AreEqual(Color.Red.ToArgb(), form.BackColor.ToArgb())
        form.Close()
        CType(form, Form).Close()
        Assert.AreEqual({True, False}, closedFromCode)
    End Sub

    <Test> Public Sub MessagesDialogShowsTheTextAndOKClosesIt()
        Dim messages As New frmImpMessagesBase()
        messages.Messages = "line 1" & vbCrLf & "line 2"
        messages.Show()
        Assert.AreEqual("line 1" & vbCrLf & "line 2", messages.txtMessages.Text)
        ' OK leaves the messages dialog no longer visible.
        messages.cmdOK.PerformClick()
        Assert.IsFalse(messages.Visible)
    End Sub

    ''' <summary>
    ''' Parents are named by dotted path, such as "Customer.Address" for City. The True second
    ''' argument marks the entries given children here, and Orders' fourth argument gives it the
    ''' "cfs" image checked below.
    ''' </summary>
    Private Function NewPicker() As frmFPicker
        Dim picker As New frmFPicker()
        picker.AddNode("Customer", True)
        picker.AddNode("Name", False, "Customer")
        picker.AddNode("Address", True, "Customer")
        picker.AddNode("City", False, "Customer.Address")
        picker.AddNode("Orders", True, "Customer", True)
        picker.AddNode("Total", False, "Customer.Orders")
        picker.AddNode("Date")
        Return picker
    End Function

    <Test> Public Sub FieldPickerBuildsSortedTreeAndPreselectsTheFieldName()
        Dim picker As frmFPicker = NewPicker()
        Dim tree As TreeView = FindChild(Of TreeView)(picker)
        ' FieldName is given in lower case and matches nodes keyed by the lower-case dotted path.
        ' After OK, FieldName comes back in the nodes' own case, "Customer.Address.City".
        picker.FieldName = "customer.address.city"
        Dim selected As String = Nothing, customerChildren As New List(Of String)
        ShowDialog(picker, Sub()
                               ' Xvfb has no window manager to activate the dialog.
                               Raise(picker, "Activated", EventArgs.Empty)
                               selected = tree.SelectedNode?.Name
                               For Each node As TreeNode In tree.Nodes("customer").Nodes
                                   customerChildren.Add(node.Text)
                               Next
                               picker.cmdOK.PerformClick()
                           End Sub)
        Assert.AreEqual("customer.address.city", selected)
        ' Customer's children keep the order they were added in, not alphabetical order, which
        ' would start with Address.
        Assert.AreEqual({"Name", "Address", "Orders"}, customerChildren)
        Assert.AreEqual("cfs", tree.Nodes.Find("customer.orders", True)(0).ImageKey)
        Assert.AreEqual("Customer.Address.City", picker.FieldName)
        Assert.IsFalse(picker.Canceled)
    End Sub

    <Test> Public Sub FieldPickerKeepsAFolderOpenAndCancelSetsCanceled()
        Dim picker As frmFPicker = NewPicker()
        Dim tree As TreeView = FindChild(Of TreeView)(picker)
        Dim openAfterOK As Boolean
        ShowDialog(picker, Sub()
                               ' No FieldName was set.
                               Raise(picker, "Activated", EventArgs.Empty)
                               ' OK with a node that has children leaves the picker open. Cancel
                               ' then closes it and sets Canceled.
                               tree.SelectedNode = tree.Nodes("customer")
                               picker.cmdOK.PerformClick()
                               openAfterOK = picker.Visible
                               picker.cmdCancel.PerformClick()
                           End Sub)
        Assert.IsTrue(openAfterOK)
        Assert.IsTrue(picker.Canceled)
    End Sub
End Class
