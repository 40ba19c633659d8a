<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropSheet
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            UserControl_Terminate()
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PropSheet))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PropDlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.PropDlgColor = New System.Windows.Forms.ColorDialog
        Me.PropDlgFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.PropImgLst2 = New System.Windows.Forms.ImageList(Me.components)
        Me.PropGrid = New Mellaria.SAF.SAFGrid.SGrid
        CType(Me.PropGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PropImgLst2
        '
        Me.PropImgLst2.ImageStream = CType(resources.GetObject("PropImgLst2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.PropImgLst2.TransparentColor = System.Drawing.Color.Magenta
        Me.PropImgLst2.Images.SetKeyName(0, "plus")
        Me.PropImgLst2.Images.SetKeyName(1, "minus")
        Me.PropImgLst2.Images.SetKeyName(2, "ellipsis")
        Me.PropImgLst2.Images.SetKeyName(3, "arrdown")
        Me.PropImgLst2.Images.SetKeyName(4, "blank")
        '
        'PropGrid
        '
        Me.PropGrid.AllowRowSelect = False
        Me.PropGrid.AllowUpdate = True
        Me.PropGrid.AllowUserToAddRows = False
        Me.PropGrid.AllowUserToDeleteRows = False
        Me.PropGrid.AllowUserToResizeColumns = False
        Me.PropGrid.AllowUserToResizeRows = False
        Me.PropGrid.AlternatingRowStyle = False
        Me.PropGrid.BackgroundColor = System.Drawing.SystemColors.Control
        Me.PropGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PropGrid.CellTipsDelay = 500
        Me.PropGrid.ColumnFooters = False
        Me.PropGrid.ColumnHeadersVisible = False
        Me.PropGrid.DataMode = Mellaria.SAF.SAFGrid.SGridDataModeConstants.SGridDataVirtual
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.4!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PropGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.PropGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.PropGrid.EnableHeadersVisualStyles = False
        Me.PropGrid.GridColor = System.Drawing.Color.DarkGray
        Me.PropGrid.Location = New System.Drawing.Point(0, 0)
        Me.PropGrid.MarqueeStyle = Mellaria.SAF.SAFGrid.MarqueeStyleConstants.LightRowBorders
        Me.PropGrid.MultiSelect = False
        Me.PropGrid.Name = "PropGrid"
        Me.PropGrid.RowHeadersVisible = False
        Me.PropGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.PropGrid.RowTemplate.Height = 20
        Me.PropGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PropGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.PropGrid.ShowCellToolTips = False
        Me.PropGrid.Size = New System.Drawing.Size(400, 300)
        Me.PropGrid.StandardTab = True
        Me.PropGrid.TabIndex = 0
        Me.PropGrid.VirtualMode = True
        '
        'PropSheet
        '
        Me.Controls.Add(Me.PropGrid)
        Me.Name = "PropSheet"
        Me.Size = New System.Drawing.Size(400, 300)
        CType(Me.PropGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public PropDlgOpen As System.Windows.Forms.OpenFileDialog
    Public PropDlgColor As System.Windows.Forms.ColorDialog
    Public PropDlgFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents PropGrid As Mellaria.SAF.SAFGrid.SGrid
    Friend WithEvents PropImgLst2 As System.Windows.Forms.ImageList
End Class
