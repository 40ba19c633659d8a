' Places two child controls beside or above each other, with a draggable bar between them, inside
' this control. The LUPanel and RDPanel setters adopt a control into Controls, save its Dock and
' clear it. RecalculateSplitPos works out the bar rectangle and both panel rectangles and applies
' them. It uses the percentage when no panel is fixed and the pixel distance when one is. The
' SplitLine mouse handlers move the bar during a drag, turn its final spot back into percentage
' and distance, redo the layout and raise SplitterMoved. No layout happens until EndInit, so
' values set before that are only stored.
Imports System.ComponentModel.Design
Imports System.ComponentModel

<Designer("System.Windows.Forms.Design.ParentControlDesigner,System.Design", GetType(IDesigner))> _
Partial Public Class SplitterCtl
    Implements ISupportInitialize

    ''' <summary>
    ''' Position of the bar as a percentage of the width (vertical) or height (horizontal). It
    ''' drives the layout whenever FixedPanel is None.
    ''' </summary>
    Private _SplitPosInPercents As Integer = 50
    ''' <summary>
    ''' Offset of the bar in pixels from the left or top edge. It drives the layout when a panel is
    ''' fixed, and drags and the SplitPos setter keep it up to date.
    ''' </summary>
    Private _SplitterDistance As Integer
    Private _Orientation As Orientation = Orientation.Vertical
    ''' <summary>
    ''' Ends of the split line across the control. pt1 also gives the top-left corner of the bar
    ''' rectangle.
    ''' </summary>
    Private pt1 As Point
    Private pt2 As Point
    Private mpt1 As Point
    Private mpt2 As Point
    ''' <summary>
    ''' Rectangles from the latest layout. panel2 stays as it was until the next layout, so the
    ''' Panel2-fixed branch can compare the new extent with its old right or bottom edge.
    ''' </summary>
    Private panel1 As Rectangle
    Private panel2 As Rectangle
    Private splitPanel As Rectangle
    Private movingSplitPanel As Rectangle
    Private _SplitterWidth As Integer = 3
    ''' <summary>
    ''' True from MouseDown to MouseUp on SplitLine. MouseMove only drags the bar while it is set.
    ''' </summary>
    Private _MouseDownInSplit As Boolean
    ''' <summary>
    ''' Set by EndInit. Until then RecalculateSplitPos returns at once.
    ''' </summary>
    Private _initialized As Boolean
    Const WS_EX_NOACTIVATE As Integer = &H8000000

    Const WS_EX_CONTROLPARENT As Integer = &H10000
    ''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' New members
    ''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private _p1collapsed As Boolean
    Private _p2collapsed As Boolean
    ''' <summary>
    ''' These bounds are fractions of the control's extent and are applied only when a panel is
    ''' fixed.
    ''' </summary>
    Private Const _barmin = 0.05
    Private Const _barmax = 0.95
    Private _LUPanel As Control
    Private _RDPanel As Control
    Private _SplitColor, _SplitDarkColor As Color
    ''' <summary>
    ''' Dock values the adopted controls had before they were adopted. They are put back when a
    ''' control is released.
    ''' </summary>
    Private _lupaneldock, _rdpaneldock As DockStyle
    Public Event SplitterMoved(ByVal sender As Object, ByVal e As EventArgs)

    '----------------------------------------------------------------------------------------------------
    Private WithEvents AddedControl As Control
    '----------------------------------------------------------------------------------------------------

    Private _FixedPanel As FixedPanel

    '----------------------------------------------------------------------------------------------------
    Public Property LUPanel() As Control
        Get
            Return _LUPanel
        End Get
        Set(ByVal Value As Control)
            ' Assigning Nothing releases the current control: its saved Dock comes back, it leaves
            ' Controls and the field is cleared. No new layout runs here.
            If Value Is Nothing Then

                If _LUPanel IsNot Nothing Then
                    _LUPanel.Dock = _lupaneldock
                End If

                If Me.Controls.Contains(_LUPanel) Then

                    Me.Controls.Remove(_LUPanel)

                End If
                _LUPanel = Value
            Else
                ' A control already placed here is given back its Dock and removed first.
                If _LUPanel IsNot Nothing AndAlso _LUPanel IsNot Value Then LUPanel = Nothing
                _LUPanel = Value
                ' Dock is saved and then forced to None because RecalculateSplitPos sets this
                ' control's Bounds, and a docked control would have its bounds overridden by
                ' docking.
                _lupaneldock = LUPanel.Dock
                LUPanel.Dock = DockStyle.None

                ' The control is added only if it is not already a child. It gets its bounds at
                ' the next RecalculateSplitPos, not here.
                If Not Me.Controls.Contains(_LUPanel) Then

                    Me.Controls.Add(_LUPanel)

                End If
            End If

        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
    Public Property RDPanel() As Control
        Get
            Return _RDPanel
        End Get
        Set(ByVal Value As Control)
            ' Same release and adopt steps as LUPanel, using the RD fields.
            If Value Is Nothing Then
                If _RDPanel IsNot Nothing Then
                    _RDPanel.Dock = _rdpaneldock
                End If
                If Me.Controls.Contains(_RDPanel) Then

                    Me.Controls.Remove(_RDPanel)

                End If
                _RDPanel = Value
            Else
                If _RDPanel IsNot Nothing AndAlso _RDPanel IsNot Value Then RDPanel = Nothing
                _RDPanel = Value
                _rdpaneldock = RDPanel.Dock
                RDPanel.Dock = DockStyle.None

                If Not Me.Controls.Contains(_RDPanel) Then

                    Me.Controls.Add(_RDPanel)

                End If
            End If

        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
    Public Sub RemoveControls()
        ' Releases both controls so each gets its original Dock back.
        LUPanel = Nothing
        RDPanel = Nothing
    End Sub

    '----------------------------------------------------------------------------------------------------
    <DefaultValue(3)> _
    Public Property SplitterWidth() As Integer
        Get
            Return _SplitterWidth
        End Get
        Set(ByVal value As Integer)
            ' Thickness of the bar in pixels. panel2 starts this far past the split point, so a
            ' change shifts and shrinks panel2.
            _SplitterWidth = value
            RecalculateSplitPos()
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
    <DefaultValue(Orientation.Vertical)> _
    Public Property Orientation() As Orientation
        Get
            Return _Orientation
        End Get
        Set(ByVal value As Orientation)
            _Orientation = value
            ' The SplitLine cursor matches the drag axis: a horizontal bar moves up and down
            ' (SizeNS), a vertical bar left and right (SizeWE).
            Select Case _Orientation
                Case Orientation.Horizontal
                    SplitLine.Cursor = Cursors.SizeNS
                Case Orientation.Vertical
                    SplitLine.Cursor = Cursors.SizeWE
            End Select
            RecalculateSplitPos()
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
    <DefaultValue(50)> _
    Public Property SplitPos() As Integer
        Get
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' New code to work in SCS
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not (Me.DesignMode) Then
                If _Orientation = Orientation.Horizontal Then
                    ' Outside design mode the percentage is recomputed from the stored distance
                    ' and rounded to an Integer, so 150 px of 445 px gives 33.7, reported as 34. At a
                    ' zero Height or Width the last percentage is kept.
                    If Me.Height > 0 Then _SplitPosInPercents = _SplitterDistance / (Me.Height / 100)
                Else
                    If Me.Width > 0 Then _SplitPosInPercents = _SplitterDistance / (Me.Width / 100)
                End If
            End If

            ' In design mode the stored percentage is returned as set, without recomputing it from
            ' the distance.
            Return _SplitPosInPercents
        End Get
        Set(ByVal value As Integer)
            ' The percentage is also turned into a pixel distance at the current extent, so the
            ' fixed-panel layout starts from the same spot. For example, width 400 at 25 gives 100
            ' px. Width 301 at 50 gives 150.5, which Integer conversion rounds to the even 150.
            _SplitPosInPercents = value

            If _Orientation = Orientation.Horizontal Then
                _SplitterDistance = Me.Height / 100 * _SplitPosInPercents
            Else
                _SplitterDistance = Me.Width / 100 * _SplitPosInPercents
            End If

            RecalculateSplitPos()
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
    Private Sub RecalculateSplitPos()

        ' Layout is skipped until EndInit has run.
        If Not (_initialized) Then Exit Sub

        InSAFDesign(Me)

        ' With a zero extent in the split direction the last layout stays as it was. The
        ' fixed-panel branch below also divides by that extent.
        If (Me.Height = 0 AndAlso _Orientation = Orientation.Horizontal) OrElse _
            (Me.Width = 0 AndAlso _Orientation = Orientation.Vertical) Then
            Exit Sub
        End If


        If _Orientation = Orientation.Horizontal Then

            pt1.X = 0

            ' In percentage mode the stored distance is ignored. For example, height 300 at 40
            ' puts the bar at Y 120.
            If FixedPanel = FixedPanel.None Then
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' New code to work in SCS
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                pt1.Y = Me.Height / 100 * _SplitPosInPercents
            Else
                ' With Panel1 fixed, the pixel distance is kept but clamped to 5%–95% of the
                ' extent. For example, 10 px of 310 px is 3.2%, which is raised to 15.5 and stored
                ' as 16. With Panel2 fixed, the distance first moves by as much as the extent
                ' changed since the last layout (panel2 still ends at the old extent), so Panel2
                ' keeps its size.
                If FixedPanel = Windows.Forms.FixedPanel.Panel2 AndAlso panel2.Bottom > 0 Then _SplitterDistance += Me.Height - panel2.Bottom
                If _SplitterDistance / Me.Height < _barmin Then
                    _SplitterDistance = Me.Height * _barmin
                ElseIf _SplitterDistance / Me.Height > _barmax Then
                    _SplitterDistance = Me.Height * _barmax
                End If
                pt1.Y = _SplitterDistance
            End If

            pt2.X = Me.Width
            pt2.Y = pt1.Y

        Else

            If FixedPanel = FixedPanel.None Then
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' New code to work in SCS
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                pt1.X = Me.Width / 100 * _SplitPosInPercents
            Else
                ' Example of the Panel2 shift: width grows from 400 to 500, panel2.Right was 400,
                ' and a distance of 150 becomes 250, so panel2 keeps its width. The check for
                ' Right > 0 skips the shift while panel2 is still empty, before the first full
                ' layout.
                If FixedPanel = Windows.Forms.FixedPanel.Panel2 AndAlso panel2.Right > 0 Then _SplitterDistance += Me.Width - panel2.Right
                If _SplitterDistance / Me.Width < _barmin Then
                    _SplitterDistance = Me.Width * _barmin
                ElseIf _SplitterDistance / Me.Width > _barmax Then
                    _SplitterDistance = Me.Width * _barmax
                End If
                pt1.X = _SplitterDistance
            End If

            pt1.Y = 0

            pt2.X = pt1.X
            pt2.Y = Me.Height
        End If


        ' panel1 runs from the origin up to pt1 and panel2 starts after the bar. Horizontal
        ' example: height 300, pt1.Y 120, bar 3 gives panel1 height 120 and panel2 at Y 123 with
        ' height 177.
        splitPanel.Location = pt1

        If _Orientation = Orientation.Horizontal Then

            splitPanel.Height = _SplitterWidth
            splitPanel.Width = Me.Width

            panel1.Height = pt1.Y
            panel1.Width = Me.Width

            panel2.Location = New Point(0, splitPanel.Height + pt1.Y)
            panel2.Size = New Size(Me.Width, Me.Height - panel2.Location.Y)

        Else
            splitPanel.Width = _SplitterWidth
            splitPanel.Height = Me.Height

            panel1.Height = Me.Height
            panel1.Width = pt1.X

            ' Vertical example: width 400, pt1.X 200, bar 3 gives panel1 width 200 and panel2 at X
            ' 203 with width 197.
            panel2.Location = New Point(splitPanel.Width + pt1.X, 0)
            panel2.Size = New Size(Me.Width - panel2.Location.X, Me.Height)
        End If

        ' SplitLine gets the bar rectangle even when it is about to be hidden, so it is already in
        ' place when shown again.
        SplitLine.Bounds = splitPanel
        If _p1collapsed OrElse _p2collapsed Then
            SplitLine.Visible = False
        Else
            SplitLine.Visible = True
        End If

        ' A collapsed panel is hidden. When the other panel is collapsed, this one fills the whole
        ' client area. If both are collapsed, both are hidden.
        If _LUPanel IsNot Nothing Then
            _LUPanel.Visible = Not _p1collapsed
            If _p2collapsed Then
                _LUPanel.Bounds = New Rectangle(0, 0, Me.Width, Me.Height)
            Else
                _LUPanel.Bounds = panel1
            End If
        End If

        If _RDPanel IsNot Nothing Then
            _RDPanel.Visible = Not _p2collapsed
            If _p1collapsed Then
                _RDPanel.Bounds = New Rectangle(0, 0, Me.Width, Me.Height)
            Else
                _RDPanel.Bounds = panel2
            End If
        End If

    End Sub

    ''' <summary>
    ''' Blocks nested OnResize calls while a layout from OnResize is still running.
    ''' </summary>
    Dim _busy As Boolean
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        If _busy Then Exit Sub
        _busy = True
        ' Suspending layout groups the child bound changes so they are applied in one pass on
        ' ResumeLayout.
        Me.SuspendLayout()

        RecalculateSplitPos()

        Me.ResumeLayout()
        _busy = False

    End Sub

	Private Sub DrawSplitter(ByVal sender As Object, ByVal g As Graphics)
		If Not _MouseDownInSplit Then
			'draw the splitter in its normal state
			Using gp As New Pen(SystemColors.ButtonFace, _SplitterWidth)
				g.DrawLine(gp, pt1, pt2)
			End Using
		Else
			'draw the splitter as it is moving
			Using gp As New Pen(Color.FromArgb(128, Color.Black), _SplitterWidth)
				g.DrawLine(gp, mpt1, _
				mpt2)
			End Using
		End If
	End Sub


    '----------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        On Error Resume Next
        MyBase.OnControlAdded(e)

        AddHandler e.Control.Move, AddressOf AddedControl_Move
    End Sub

    '----------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnControlRemoved(ByVal e As ControlEventArgs)
        On Error Resume Next
        MyBase.OnControlRemoved(e)

        ' Detaches the Move handler attached in OnControlAdded, so a removed child no longer calls
        ' into this control.
        RemoveHandler e.Control.Move, AddressOf AddedControl_Move
    End Sub

    '----------------------------------------------------------------------------------------------------
    Private Sub AddedControl_Move(ByVal sender As Object, ByVal e As EventArgs) Handles AddedControl.Move

    End Sub

    '----------------------------------------------------------------------------------------------------
    Private Sub SplitLine_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitLine.LocationChanged
        ' Bar moves during a drag update the pixel distance live only when no panel is fixed.
        ' Otherwise the distance is set on MouseUp.
        If FixedPanel = FixedPanel.None Then
            If _Orientation = Orientation.Vertical Then
                _SplitterDistance = SplitLine.Left
            Else
                _SplitterDistance = SplitLine.Top
            End If
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    Private Sub SplitLine_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitLine.MouseDown

        On Error Resume Next

        ' Starts a drag. The bar takes the dark color until MouseUp puts _SplitColor back.
        _MouseDownInSplit = True

        ''''''''''''''''''''''''''''''''''''''''''''''
        ' Highlight the splitter when dragging
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        SplitLine.BackColor = _SplitDarkColor
        SplitLine.Invalidate()

    End Sub

    '----------------------------------------------------------------------------------------------------
    Private Sub SplitLine_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitLine.MouseMove

        On Error Resume Next

        Dim pt As Point

        If _MouseDownInSplit Then

            Select Case _Orientation
                Case Orientation.Horizontal

                    ' e.Location is relative to SplitLine, so it goes through screen coordinates
                    ' into this control's client coordinates. The bar is then moved to that point.
                    pt = New Point(0, Me.PointToClient(SplitLine.PointToScreen(e.Location)).Y)

                    ' The bar only moves while strictly inside the control. For example, height
                    ' 300 and width 3 allow Y from 1 to 296. A point outside that range leaves the
                    ' bar at its last valid spot.
                    If pt.Y > 0 AndAlso pt.Y < Me.Height - _SplitterWidth Then
                        SplitLine.Location = pt
                    End If

                Case Orientation.Vertical

                    pt = New Point(Me.PointToClient(SplitLine.PointToScreen(e.Location)).X, 0)

                    If pt.X > 0 AndAlso pt.X < Me.Width - _SplitterWidth Then
                        SplitLine.Location = pt
                    End If

            End Select

        Else

            ' Without a drag, the mouse only sets the cursor for the current orientation.
            Select Case _Orientation
                Case Orientation.Horizontal
                    SplitLine.Cursor = Cursors.SizeNS
                Case Orientation.Vertical
                    SplitLine.Cursor = Cursors.SizeWE
            End Select

        End If


    End Sub

    '----------------------------------------------------------------------------------------------------
    Private Sub SplitLine_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitLine.MouseUp

        On Error Resume Next

        SplitLine.BackColor = _SplitColor
    
        _MouseDownInSplit = False

        ' The final bar position becomes both a percentage and a distance, so both layout modes
        ' agree afterwards. For example, Y 90 in height 300 gives 90 / 3 = 30.
        If _Orientation = Windows.Forms.Orientation.Horizontal Then
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' New code to work in SCS
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            _SplitPosInPercents = SplitLine.Location.Y / (Me.Height / 100)
            _SplitterDistance = SplitLine.Location.Y
        Else
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' New code to work in SCS
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            _SplitPosInPercents = SplitLine.Location.X / (Me.Width / 100)
            _SplitterDistance = SplitLine.Location.X
        End If

        RecalculateSplitPos()
        SplitLine.Invalidate()

        ' Raised after the new layout is applied. The sender is SplitLine (the sender of this
        ' handler) and the EventArgs is Nothing.
        RaiseEvent SplitterMoved(sender, Nothing)
    End Sub

    '----------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        On Error Resume Next
        ' The layout runs before the base call raises VisibleChanged, so handlers of that event
        ' see the updated bounds.
        RecalculateSplitPos()
        MyBase.OnVisibleChanged(e)
    End Sub

    '----------------------------------------------------------------------------------------------------
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

    End Sub

    '----------------------------------------------------------------------------------------------------
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ' Marks initialization done, applies the split color and runs the first layout with all
        ' values set during initialization.
        _initialized = True
        Me.SplitLine.BackColor = _SplitColor
        RecalculateSplitPos()
    End Sub

    '----------------------------------------------------------------------------------------------------
    Public Property Panel1Collapsed() As Boolean
        Get
            Return _p1collapsed
        End Get
        Set(ByVal value As Boolean)
            ' Collapsing or restoring takes effect at once through a new layout.
            _p1collapsed = value
            RecalculateSplitPos()
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
    Public Property Panel2Collapsed() As Boolean
        Get
            Return _p2collapsed
        End Get
        Set(ByVal value As Boolean)
            _p2collapsed = value
            RecalculateSplitPos()
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
    Public Property FixedPanel() As Windows.Forms.FixedPanel
        Get
            Return _FixedPanel
        End Get
        Set(ByVal Value As Windows.Forms.FixedPanel)
            ' The new mode is only stored here. It takes effect at the next RecalculateSplitPos,
            ' for example on resize or a property change.
            _FixedPanel = Value
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
    Private Sub SplitLine_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitLine.SizeChanged

    End Sub
End Class
