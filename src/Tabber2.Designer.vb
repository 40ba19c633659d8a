<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Tabber2
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            bNotSelectedBrush.Dispose()
            bSelectedBrush.Dispose()
            bTextBrush.Dispose()
            pDarkPen.Dispose()
            pShadowPen.Dispose()
        Finally
            If Not Me.DesignMode Then
                MyBase.Dispose(Disposing)
            End If
        End Try
    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Tabber2))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdBottom = New Mellaria.SAF.SAFGrid.SButtonNonSelectable()
        Me.CmdRight = New Mellaria.SAF.SAFGrid.SButtonNonSelectable()
        Me.CmdLeft = New Mellaria.SAF.SAFGrid.SButtonNonSelectable()
        Me.CmdTop = New Mellaria.SAF.SAFGrid.SButtonNonSelectable()
        Me.STSplitter = New Mellaria.SAF.SAFCompNET.SplitterCtl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PicTabs = New System.Windows.Forms.PictureBox()
        Me.HorScroll = New System.Windows.Forms.HScrollBar()
        CType(Me.STSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.STSplitter.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PicTabs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdBottom
        '
        Me.CmdBottom.BackColor = System.Drawing.SystemColors.Control
        Me.CmdBottom.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdBottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdBottom.Image = CType(resources.GetObject("CmdBottom.Image"), System.Drawing.Image)
        Me.CmdBottom.Location = New System.Drawing.Point(123, 111)
        Me.CmdBottom.Name = "CmdBottom"
        Me.CmdBottom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdBottom.Size = New System.Drawing.Size(15, 17)
        Me.CmdBottom.TabIndex = 4
        Me.CmdBottom.TabStop = False
        Me.CmdBottom.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdBottom.UseVisualStyleBackColor = True
        '
        'CmdRight
        '
        Me.CmdRight.BackColor = System.Drawing.SystemColors.Control
        Me.CmdRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdRight.Image = CType(resources.GetObject("CmdRight.Image"), System.Drawing.Image)
        Me.CmdRight.Location = New System.Drawing.Point(108, 111)
        Me.CmdRight.Name = "CmdRight"
        Me.CmdRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdRight.Size = New System.Drawing.Size(15, 17)
        Me.CmdRight.TabIndex = 3
        Me.CmdRight.TabStop = False
        Me.CmdRight.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdRight.UseVisualStyleBackColor = True
        '
        'CmdLeft
        '
        Me.CmdLeft.BackColor = System.Drawing.SystemColors.Control
        Me.CmdLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdLeft.Image = CType(resources.GetObject("CmdLeft.Image"), System.Drawing.Image)
        Me.CmdLeft.Location = New System.Drawing.Point(93, 111)
        Me.CmdLeft.Name = "CmdLeft"
        Me.CmdLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdLeft.Size = New System.Drawing.Size(15, 17)
        Me.CmdLeft.TabIndex = 2
        Me.CmdLeft.TabStop = False
        Me.CmdLeft.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdLeft.UseVisualStyleBackColor = True
        '
        'CmdTop
        '
        Me.CmdTop.BackColor = System.Drawing.SystemColors.Control
        Me.CmdTop.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdTop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdTop.Image = CType(resources.GetObject("CmdTop.Image"), System.Drawing.Image)
        Me.CmdTop.Location = New System.Drawing.Point(78, 111)
        Me.CmdTop.Name = "CmdTop"
        Me.CmdTop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdTop.Size = New System.Drawing.Size(15, 17)
        Me.CmdTop.TabIndex = 1
        Me.CmdTop.TabStop = False
        Me.CmdTop.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdTop.UseVisualStyleBackColor = True
        '
        'STSplitter
        '
        Me.STSplitter.BackColor = System.Drawing.SystemColors.Control
        Me.STSplitter.Controls.Add(Me.Panel1)
        Me.STSplitter.Controls.Add(Me.HorScroll)
        Me.STSplitter.FixedPanel = System.Windows.Forms.FixedPanel.None
        Me.STSplitter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.STSplitter.Location = New System.Drawing.Point(198, 63)
        Me.STSplitter.LUPanel = Me.Panel1
        Me.STSplitter.Margin = New System.Windows.Forms.Padding(0)
        Me.STSplitter.Name = "STSplitter"
        Me.STSplitter.Panel1Collapsed = False
        Me.STSplitter.Panel2Collapsed = False
        Me.STSplitter.RDPanel = Me.HorScroll
        Me.STSplitter.Size = New System.Drawing.Size(415, 53)
        Me.STSplitter.SplitPos = 52
        Me.STSplitter.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PicTabs)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(216, 53)
        Me.Panel1.TabIndex = 7
        '
        'PicTabs
        '
        Me.PicTabs.BackColor = System.Drawing.SystemColors.Control
        Me.PicTabs.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicTabs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PicTabs.Location = New System.Drawing.Point(3, 3)
        Me.PicTabs.Name = "PicTabs"
        Me.PicTabs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicTabs.Size = New System.Drawing.Size(128, 23)
        Me.PicTabs.TabIndex = 0
        Me.PicTabs.TabStop = False
        '
        'HorScroll
        '
        Me.HorScroll.Cursor = System.Windows.Forms.Cursors.Default
        Me.HorScroll.LargeChange = 1
        Me.HorScroll.Location = New System.Drawing.Point(219, 0)
        Me.HorScroll.Maximum = 32767
        Me.HorScroll.Name = "HorScroll"
        Me.HorScroll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HorScroll.Size = New System.Drawing.Size(196, 53)
        Me.HorScroll.TabIndex = 6
        '
        'Tabber2
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.STSplitter)
        Me.Controls.Add(Me.CmdBottom)
        Me.Controls.Add(Me.CmdRight)
        Me.Controls.Add(Me.CmdLeft)
        Me.Controls.Add(Me.CmdTop)
        Me.Name = "Tabber2"
        Me.Size = New System.Drawing.Size(724, 208)
        CType(Me.STSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.STSplitter.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.PicTabs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
    Friend WithEvents PicTabs As System.Windows.Forms.PictureBox
    Friend WithEvents HorScroll As System.Windows.Forms.HScrollBar
    Friend WithEvents STSplitter As SplitterCtl
    Friend WithEvents CmdBottom As Mellaria.SAF.SAFGrid.SButtonNonSelectable
    Friend WithEvents CmdRight As Mellaria.SAF.SAFGrid.SButtonNonSelectable
    Friend WithEvents CmdLeft As Mellaria.SAF.SAFGrid.SButtonNonSelectable
    Friend WithEvents CmdTop As Mellaria.SAF.SAFGrid.SButtonNonSelectable
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
