<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplitterCtl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitLine = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'SplitLine
        '
        Me.SplitLine.BackColor = System.Drawing.Color.LightGray
        Me.SplitLine.CausesValidation = False
        Me.SplitLine.Location = New System.Drawing.Point(211, 0)
        Me.SplitLine.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitLine.Name = "SplitLine"
        Me.SplitLine.Size = New System.Drawing.Size(7, 310)
        Me.SplitLine.TabIndex = 0
        Me.SplitLine.Visible = False
        '
        'SplitterCtl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.SplitLine)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "SplitterCtl"
        Me.Size = New System.Drawing.Size(445, 310)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitLine As System.Windows.Forms.Panel

End Class
