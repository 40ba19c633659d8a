<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SAFFormBase
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SAFFormBase))
        Me.Help = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'SAFFormBase
        '
        Me.ClientSize = New System.Drawing.Size(292, 260)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "SAFFormBase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "SAFFormBase"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Help As System.Windows.Forms.HelpProvider
End Class
