<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SAFIForm
    Inherits SAFFormBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If

        Catch
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'SAFIForm
        '
        Me.ClientSize = New System.Drawing.Size(292, 260)
        Me.Name = "SAFIForm"
        Me.Text = "SAFIForm"
        Me.ResumeLayout(False)

    End Sub
End Class
