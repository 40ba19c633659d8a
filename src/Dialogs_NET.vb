' A field picker dialog. The caller fills a tree of nodes keyed by lowercased dotted paths through
' ClearTree and AddNode, adding parents before children, may preset FieldName, and then shows the
' form. On activation the node matching the remembered name is selected again and the tree is
' sorted with TreeViewComparer. Mouse clicks and OK copy a node's FullPath into the text box,
' which FieldName reads, and OK and Cancel set Canceled before closing. Expand, Collapse and
' NodeClick pass tree activity on to listeners.
Option Compare Text
Option Explicit On
Option Strict On
Public Class frmFPicker
    Inherits SAFIForm

    Event Expand(ByVal Sender As Object, ByVal e As ExpandEventArgs)
    Event Collapse(ByVal Sender As Object, ByVal e As CollapseEventArgs)
    Event NodeClick(ByVal Sender As Object, ByVal e As ClickEventArgs)


    ''' <summary>
    ''' Set by a mouse press on the tree and consumed by the next node click, so only mouse-driven
    ''' clicks change the chosen text; OK and Cancel clear it.
    ''' </summary>
    Private withMouse As Boolean
    ''' <summary>
    ''' Read by the caller after closing; only the Cancel button sets it True, and OK sets it False.
    ''' </summary>
    Public Canceled As Boolean
    ''' <summary>
    ''' When True, nodes that have children are not picked by a click or by OK, and double-click
    ''' does not act as OK; the constructor starts it at True.
    ''' </summary>
    Private mExpandOnClick As Boolean
    Private mVisible As Boolean
    ''' <summary>
    ''' The last name chosen by a click or set through FieldName; Activated uses it to find the node
    ''' to select again.
    ''' </summary>
    Private mOldText As String

Private Sub TreeView1_Collapse(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCollapse
    RaiseEvent Collapse(Me, New CollapseEventArgs(eventArgs.Node))
End Sub


Private Sub TreeView1_Expand(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
    RaiseEvent Expand(Me, New ExpandEventArgs(eventArgs.Node))
End Sub

Private Sub frmFPicker_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Activated
    ' Finds the node for the remembered field name. Sort reorders the nodes, so the selection is
    ' set again after sorting.
    ' With no field name remembered there is no node to look up, and Find refuses an empty key.
    Dim NodeA As TreeNode() = If(String.IsNullOrEmpty(mOldText), New TreeNode() {}, TreeView1.Nodes.Find(StrConv(mOldText, vbLowerCase), True))
    If NodeA.Length > 0 Then
        TreeView1.SelectedNode = NodeA(0)
    End If
    ' Gives the tree keyboard focus; BeginUpdate and EndUpdate keep it from repainting while the
    ' nodes reorder.
    TreeView1.Select()
    TreeView1.BeginUpdate()
    TreeView1.Sort()
    TreeView1.EndUpdate()
    If NodeA.Length > 0 Then
        TreeView1.SelectedNode = NodeA(0)
    End If

End Sub

Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
    ' Selections made while the form is hidden leave the text box untouched, so a preset FieldName
    ' survives until the form is shown.
    If Visible Then txtField.Text = e.Node.FullPath
End Sub

Private Sub TreeView1_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
    ' Marks the coming NodeMouseClick as mouse-driven.
    If TreeView1.HitTest(eventArgs.X, eventArgs.Y) IsNot Nothing Then
        withMouse = True
    End If
End Sub

Private Sub TreeView1_NodeClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
    If Me.withMouse Then
        ' A leaf is always taken; a node with children is taken only when ExpandOnClick is off,
        ' and otherwise the text keeps its earlier value.
        If eventArgs.Node.Nodes.Count = 0 OrElse mExpandOnClick = False Then
            txtField.Text = eventArgs.Node.FullPath
            mOldText = txtField.Text
        End If
        withMouse = False
    End If
    ' Raised for every node click, carrying the current text even when it did not change.
    RaiseEvent NodeClick(Me, New ClickEventArgs(txtField.Text))
End Sub

Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    MyBase.OnLoad(e)
    ' The minimum size is the size at load, so the user can enlarge the dialog but cannot shrink
    ' it below that.
    Me.MinimumSize = Me.Size
End Sub


Public Sub New()
    Call MyBase.New()
    'This call is required by the Windows Form Designer.
    InitializeComponent()
    ' From here on a failing step, such as a missing icon resource, is skipped rather than
    ' aborting construction.
    On Error Resume Next

    mExpandOnClick = True
    Dim L As New ImageList
    With L
        .ColorDepth = ColorDepth.Depth32Bit
        .ImageSize = SystemInformation.SmallIconSize
        ' These keys are the image keys AddNode assigns: item for leaves, cf and of for closed and
        ' open folders, and cfs and ofs for folders added with Node_1_N.
        .Images.Add("item", New Icon(My.Resources.window_small, .ImageSize))
        .Images.Add("cf", New Icon(My.Resources.folder, .ImageSize))
        .Images.Add("of", New Icon(My.Resources.folder_open, .ImageSize))
        .Images.Add("ofs", New Icon(My.Resources.folder_open_share, .ImageSize))
        .Images.Add("cfs", New Icon(My.Resources.folder_share, .ImageSize))
    End With
    TreeView1.ImageList = L
    ' Sort in Activated orders the nodes with this comparer.
    TreeView1.TreeViewNodeSorter = New TreeViewComparer()
End Sub

Public Sub ClearTree()
    TreeView1.Nodes.Clear()
End Sub

''' <summary>
''' Returns the new node. Parent must be the full key of an existing node, and if none matches,
''' indexing the empty Find result throws. A child's key is Parent.Item lowercased: Parent
''' Customer.Address with Item Street gives customer.address.street. An empty Item gets an empty
''' key, so Find can never return it later. Node_1_N matters only for folders.
''' </summary>
Public Function AddNode(ByVal Item As String, Optional ByVal Folder As Boolean = False, Optional ByVal Parent As String = "", Optional ByVal Node_1_N As Boolean = False) As TreeNode
    Dim N As TreeNode
    Dim sImageKey As String
    If Folder Then
        If Node_1_N Then
            sImageKey = "cfs"
        Else
            sImageKey = "cf"
        End If
    Else
        sImageKey = "item"
    End If
    ' Root nodes use only the lowercased Item as their key.
    If Parent = "" Then
        N = TreeView1.Nodes.Add(StrConv(Item, VbStrConv.Lowercase), Item, sImageKey)
    Else
        N = TreeView1.Nodes.Find(StrConv(Parent, VbStrConv.Lowercase), True)(0).Nodes.Add(If(Item <> "", StrConv(Parent & "." & Item, VbStrConv.Lowercase), ""), Item, sImageKey)
    End If
    ' Folders show an open-folder image while selected.
    If Folder Then
        If Node_1_N Then
            N.SelectedImageKey = "ofs"
        Else
            N.SelectedImageKey = "of"
        End If
    End If
    Return N
End Function

''' <summary>
''' Setting also updates the remembered name, so the next activation selects the matching node.
''' </summary>
Public Property FieldName() As String
    Get
        Return txtField.Text
    End Get
    Set(ByVal Value As String)
        txtField.Text = Value
        mOldText = Value
    End Set
End Property

Public WriteOnly Property ExpandOnClick() As Boolean
    Set(ByVal Value As Boolean)
        mExpandOnClick = Value
    End Set
End Property

Private Sub frmFPicker_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles MyBase.FormClosing
End Sub


Private Sub frmFPicker_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.VisibleChanged
    mVisible = Visible
End Sub

Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdCancel.Click
    withMouse = False
    Canceled = True
    Me.Close()
End Sub

Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdOK.Click
    ' With nothing selected, OK accepts the current text if it is not empty and otherwise does
    ' nothing.
    If TreeView1.SelectedNode Is Nothing Then
        If txtField.Text <> "" Then
            withMouse = False
            Canceled = False
            Me.Close()
            Exit Sub
        Else
            Exit Sub
        End If
    End If
    ' A node with children under ExpandOnClick leaves the dialog open; any other node puts its
    ' FullPath in the text box and closes the dialog.
    If TreeView1.SelectedNode.Nodes.Count = 0 OrElse mExpandOnClick = False Then
        txtField.Text = TreeView1.SelectedNode.FullPath
        withMouse = False
        Canceled = False
        Me.Close()
    End If
End Sub

Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
    ' When ExpandOnClick is off, double-click acts as OK; the handler does not read its event
    ' arguments, so Nothing is passed.
    If mExpandOnClick = False Then
        cmdOK_Click(Me, Nothing)
    End If
End Sub
    ''' <summary>
    ''' Carries the text box contents at the moment of a node click.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("ClickEventArgs_NET.ClickEventArgs")> _
    Public NotInheritable Class ClickEventArgs
        Inherits EventArgs

        Public fieldName As String
        Public Sub New(ByVal fieldName As String)
            Me.fieldName = fieldName
        End Sub
    End Class

    ''' <summary>
    ''' Carries the node that was collapsed.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("CollapseEventArgs_NET.CollapseEventArgs")> _
    Public NotInheritable Class CollapseEventArgs
        Inherits EventArgs

        Public Node As TreeNode
        Public Sub New(ByVal Node As TreeNode)
            Me.Node = Node
        End Sub
    End Class

    ''' <summary>
    ''' Carries the node that was expanded.
    ''' </summary>
    <System.Runtime.InteropServices.ProgId("ExpandEventArgs_NET.ExpandEventArgs")> _
Public NotInheritable Class ExpandEventArgs
        Inherits EventArgs

        Public Node As TreeNode
        Public Sub New(ByVal Node As TreeNode)
            Me.Node = Node
        End Sub
    End Class

End Class
