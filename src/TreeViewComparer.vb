''' <summary>
''' Orders tree nodes for sorting. Two nodes that both have children, or that both have none,
''' compare by their text, ignoring case; otherwise the node with children sorts after the childless
''' one.
''' </summary>
Public Class TreeViewComparer
   Implements System.Collections.IComparer
   Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements System.Collections.IComparer.Compare
      Dim tx As TreeNode = CType(x, TreeNode)
      Dim ty As TreeNode = CType(y, TreeNode)
      If (tx.Nodes.Count > 0 AndAlso ty.Nodes.Count > 0) OrElse
         (tx.Nodes.Count = 0 AndAlso ty.Nodes.Count = 0) Then
         Return CaseInsensitiveComparer.Default.Compare(tx.Text, ty.Text)
      ElseIf tx.Nodes.Count <> 0 Then
         Return 1
      Else
         Return -1
      End If
   End Function
End Class
