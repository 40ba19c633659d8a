' A tab strip control: four square navigation buttons at the left, then a splitter whose left
' panel shows a picture box where the tabs of mTabs are drawn as overlapping trapezoids, and a
' wrapped horizontal scrollbar, HorScroll. The tab collection drives everything: tabsPaint
' measures each caption, writes back each tab's Left, Width and Height, and draws them. The
' buttons and Tabs_Notify move StartTab, and RePositPic slides the picture box left so that tab
' starts at the panel edge. Mouse clicks are hit-tested against the stored tab geometry by
' tabsClick and pntInTab. The scrollbar properties map straight onto HorScroll, and its value
' changes come back out as the Change event.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports Mellaria.SAF.VB6Helper
Imports Mellaria.SAF.SAFShared

Public Class Tabber2
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised by the ScrollBar setter, before the layout is recalculated.
    ''' </summary>
    Event ScrollBarChange()
    ''' <summary>
    ''' Raised with this control as sender whenever HorScroll's value changes, and again at the end
    ''' of each scroll gesture.
    ''' </summary>
    Event Change(ByVal Sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' True when the control is at least 100 pixels wide; when False, Resize collapses the
    ''' splitter's first panel.
    ''' </summary>
    Private ShowAll As Boolean
    ''' <summary>
    ''' Pixels taken off the right of the splitter width, so another control's vertical scrollbar
    ''' can sit beside it.
    ''' </summary>
    Private mvarVSReserve As Integer
    Private mvarHSShow As Boolean
    ''' <summary>
    ''' mHeight is the control height: it starts at the system scrollbar height and becomes the
    ''' tallest caption plus 3 after painting. mBHeight and mBWidth are set equal, so the buttons
    ''' are square.
    ''' </summary>
    Private mHeight As Integer, mBHeight As Integer, mBWidth As Integer
    ''' <summary>
    ''' 1-based index of the leftmost visible tab, as given to ItemByIndex; 0 until the first
    ''' notification sets it.
    ''' </summary>
    Private StartTab As Integer
    Private WithEvents mTabs As BTabs
    ''' <summary>
    ''' Set at the end of UserControl_Initialize so the VisibleChanged handler does not run
    ''' initialization a second time.
    ''' </summary>
    Private isInitialized As Boolean = False


    ' The drawing objects
    Private pShadowPen As Pen = New Pen(SystemColors.ButtonShadow)
    Private pDarkPen As Pen = New Pen(SystemColors.ControlDark)
    Private bSelectedBrush As SolidBrush = New SolidBrush(SystemColors.Window)
    Private bNotSelectedBrush As SolidBrush = New SolidBrush(SystemColors.Control)
    Private bTextBrush As SolidBrush = New SolidBrush(SystemColors.WindowText)

    ''' <summary>
    ''' Exposes the live collection; assigning a new one does not rerun initialization or relayout.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property Tabs() As BTabs
        Get
            Tabs = mTabs
        End Get
        Set(ByVal Value As BTabs)
            mTabs = Value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call
        Me.DoubleBuffered = True
        UserControl_Initialize()
    End Sub
    ''' <summary>
    ''' Jumps to the last tab; like the other three buttons, it only reacts to the left button and
    ''' only when the jump changes StartTab.
    ''' </summary>
    Private Sub CmdBottom_MouseDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmdBottom.MouseDown
        CmdBottom.Enabled = False
        CmdBottom.Enabled = True
        If e.Button = MouseButtons.Left And StartTab < mTabs.Count Then
            StartTab = mTabs.Count
            RePositPic()
        End If
    End Sub
    Private Sub CmdLeft_MouseDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmdLeft.MouseDown
        'click left
        CmdLeft.Enabled = False
        CmdLeft.Enabled = True
        If e.Button = MouseButtons.Left And StartTab > 1 Then
            StartTab = StartTab - 1
            RePositPic()
        End If
    End Sub
    Private Sub CmdRight_MouseDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmdRight.MouseDown
        CmdRight.Enabled = False
        CmdRight.Enabled = True
        If e.Button = MouseButtons.Left And StartTab < mTabs.Count Then
            StartTab = StartTab + 1
            RePositPic()
        End If
    End Sub
    Private Sub CmdTop_MouseDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmdTop.MouseDown
        CmdTop.Enabled = False
        CmdTop.Enabled = True
        If e.Button = MouseButtons.Left And StartTab > 1 Then
            StartTab = 1
            RePositPic()
        End If
    End Sub
    ''' <summary>
    ''' A hit returns a tab Index of 1 or more; a miss returns -1 and is ignored.
    ''' </summary>
    Private Sub PicTabs_MouseDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicTabs.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim nIndex As Integer = tabsClick(e.X, e.Y)
            If nIndex > 0 Then
                mTabs.ItemByIndex(nIndex).Selected = True

                PicTabs.Refresh()
            End If
        End If
    End Sub
    Private Sub PicTabs_Paint(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicTabs.Paint
        tabsPaint(e)
    End Sub
    ''' <summary>
    ''' Creates a fresh empty tab collection, so the constructor must call this before anything
    ''' reads mTabs.
    ''' </summary>
    Private Sub UserControl_Initialize()
        Me.SetStyle(ControlStyles.Selectable, False)
        mTabs = New BTabs()
        mvarVSReserve = 0
        mvarHSShow = True
        ' Matching the system scrollbar height makes the strip line up with a standard horizontal
        ' scrollbar.
        mHeight = SystemInformation.HorizontalScrollBarHeight


        CType(CmdTop.Image, Bitmap).MakeTransparent(System.Drawing.Color.White)
        CType(CmdLeft.Image, Bitmap).MakeTransparent(System.Drawing.Color.White)
        CType(CmdRight.Image, Bitmap).MakeTransparent(System.Drawing.Color.White)
        CType(CmdBottom.Image, Bitmap).MakeTransparent(System.Drawing.Color.White)

        ' Uses mBWidth as it stands at this point; Resize sets the same bounds again from the
        ' current size.
        STSplitter.SetBounds(4 * mBWidth, 0, STSplitter.Width, mHeight)
        STSplitter.BorderStyle = BorderStyle.None

        PicTabs.Top = 0

        ' Tabs are 3 pixels shorter than the strip, the same margin tabsPaint adds back when it
        ' grows mHeight.
        mTabs.Height = mHeight - 3

        STSplitter.SplitterWidth = 5
        STSplitter.SplitPos = 50
        isInitialized = True
    End Sub
    Private Sub Tabber2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Draw a panel under the buttons
        e.Graphics.DrawLine(pShadowPen, 0, 0, 4 * mBWidth, 0)
    End Sub
    ''' <summary>
    ''' Forces the height back to mHeight and lays out from the left. Example: mHeight 17, Width
    ''' 300, VSReserve 20 puts buttons at x 0, 17, 34 and 51, and the splitter at x 68 with width
    ''' 300 - 68 - 20 = 212.
    ''' </summary>
    Private Sub Tabber2_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If Width = 0 Then Exit Sub
        Height = mHeight
        If Width < 100 Then ShowAll = False
        If Width >= 100 Then ShowAll = True

        mBHeight = mHeight
        mBWidth = mBHeight
        CmdTop.SetBounds(0, 1, mBWidth, mBHeight)
        CmdLeft.SetBounds(mBWidth, 1, mBWidth, mBHeight)
        CmdRight.SetBounds(2 * mBWidth, 1, mBWidth, mBHeight)
        CmdBottom.SetBounds(3 * mBWidth, 1, mBWidth, mBHeight)
        PicTabs.Height = mHeight

        STSplitter.Width = Width - 4 * mBWidth - mvarVSReserve
        STSplitter.SetBounds(4 * mBWidth, 0, STSplitter.Width, mHeight)

        ' Narrow controls hide the tab panel; with the scrollbar hidden, the second panel
        ' collapses and only the tabs remain.
        If Not ShowAll Then
            STSplitter.Panel1Collapsed = True
        Else
            If mvarHSShow Then
                STSplitter.Panel1Collapsed = False
                STSplitter.Panel2Collapsed = False

            Else
                STSplitter.Panel2Collapsed = True

            End If
        End If

        Me.Refresh()
        STSplitter.Refresh()
    End Sub
    ''' <summary>
    ''' Example: with StartTab 3 and that tab's Left at 120, the picture box moves to -120, so tab 3
    ''' begins at the panel's left edge. StartTab 0 leaves it where it is.
    ''' </summary>
    Private Sub RePositPic()
        If StartTab > 0 Then
            PicTabs.Left = -mTabs.ItemByIndex(StartTab).Left_Renamed
            PicTabs.Refresh()
        End If
    End Sub
    ' Properties
    '
    ' VSReserve: Amount of pixels from the button area width that are reserved for the VS of the underlying control
    ' if VSReserve is changed, the layout is recalculated
    '
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property VSReserve() As Integer
        Get
            VSReserve = mvarVSReserve
        End Get
        Set(ByVal Value As Integer)
            ' Unchanged values skip the relayout; OnResize runs the Resize handler, which reads
            ' the new reserve.
            If mvarVSReserve <> Value Then
                mvarVSReserve = Value
                OnResize(Nothing)
            End If
        End Set
    End Property
    '
    ' ScrollBar (True/False) if shown or not
    ' If ScrollBar is turned on or off, the layout is recalculated
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property ScrollBar() As Boolean
        Get
            ScrollBar = mvarHSShow
        End Get
        Set(ByVal Value As Boolean)
            ' The event fires before the relayout, so handlers see the new value while the old
            ' layout is still shown.
            If mvarHSShow <> Value Then
                mvarHSShow = Value
                RaiseEvent ScrollBarChange()
                OnResize(Nothing)
            End If
        End Set
    End Property

    '
    ' Min,Max: wrappers to the underlying HScroll
    '
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property Min() As Integer
        Get
            Min = HorScroll.Minimum

        End Get
        Set(ByVal value As Integer)
            HorScroll.Minimum = value

        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property Max() As Integer
        Get
            ' The highest value a user can reach on a WinForms scrollbar is Maximum - LargeChange
            ' + 1, so Max reports that value rather than the raw Maximum. Example: with
            ' LargeChange 10, setting Max to 100 stores Maximum 109, and the getter gives 109 - 10
            ' + 1 = 100.
            Max = HorScroll.Maximum - HorScroll.LargeChange + 1
        End Get
        Set(ByVal value As Integer)
            HorScroll.Maximum = value + HorScroll.LargeChange - 1

        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property Value() As Integer
        Get
            Value = HorScroll.Value
        End Get
        Set(ByVal value As Integer)
            ' Negative values are dropped; an out-of-range value makes the scrollbar throw, and
            ' the error is swallowed, so the old value stays.
            On Error Resume Next
2:          If value >= 0 Then
3:              HorScroll.Value = value
4:
            End If
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property SmallChange() As Integer
        Get
            SmallChange = HorScroll.SmallChange
        End Get
        Set(ByVal value As Integer)
            HorScroll.SmallChange = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property LargeChange() As Integer
        Get
            LargeChange = HorScroll.LargeChange

        End Get
        Set(ByVal value As Integer)
            ' Maximum moves by the change in LargeChange before LargeChange itself is set, so Max
            ' stays the same. Example: Max 100 with LargeChange 10 to 20 gives Maximum 109 + 20 -
            ' 10 = 119, and 119 - 20 + 1 = 100.
            HorScroll.Maximum = HorScroll.Maximum + value - HorScroll.LargeChange
            HorScroll.LargeChange = value
        End Set
    End Property
    ' SelectedItem: Wrapper to SelectedItem in the collection
    '
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property SelectedItem() As BTab
        Get
            ' Walks the collection's keys in order and returns the first selected tab, or Nothing
            ' if none is selected.
            Dim gSelectedItem As BTab, sKey As String
            gSelectedItem = Nothing
            For Each sKey In mTabs
                Dim gCurrentItem As BTab = mTabs.Item(sKey)
                If gCurrentItem.Selected Then
                    gSelectedItem = gCurrentItem
                    Exit For
                End If
            Next
            SelectedItem = gSelectedItem
        End Get
        Set(ByVal Value As BTab)
            Dim gCurrentItem As BTab, sKey As String
            For Each sKey In mTabs
                gCurrentItem = mTabs.Item(sKey)
                ' Matches by Index rather than by reference, so any BTab carrying the right Index
                ' works; with no match the selection is left as it was.
                If gCurrentItem.Index = Value.Index Then
                    gCurrentItem.Selected = True
                    Exit For
                End If
            Next
        End Set
    End Property
    ' Property SplitPos  (position of splitter)
    '
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property SplitPos() As Integer
        Get
            SplitPos = STSplitter.SplitPos
        End Get
        Set(ByVal Value As Integer)
            STSplitter.SplitPos = Value
        End Set
    End Property
    Private Sub HScroll_Change(ByVal sender As Object, ByVal e As EventArgs) Handles HorScroll.ValueChanged
        RaiseEvent Change(Me, e)
    End Sub
    ''' <summary>
    ''' Passes thumb-drag events to the control's own OnScroll, so its Scroll event follows the
    ''' inner scrollbar while dragging.
    ''' </summary>
    Private Overloads Sub HScroll_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
        MyBase.OnScroll(e)
    End Sub

    Private Sub UserControl_Terminate()

    End Sub
    ''' <summary>
    ''' Runs in two passes: the first finds the tallest caption, with the selected tab measured in
    ''' bold, and the second gives every tab that height and places it. Each tab overlaps the next
    ''' by half its height. Example: caption width 40 and height 14 give Width 40 + 21 = 61, and the
    ''' next tab starts at 0 + 61 - 7 = 54.
    ''' </summary>
    Private Sub tabsPaint(ByVal e As PaintEventArgs)
        Dim tabmaxheight As Integer, varHeightChanged As Boolean
        Dim nx As Integer = 0
        ' Static, so it is shared by every call; it stops the resize and width changes made below
        ' from starting a nested paint.
        Static InPaint As Boolean
        If InPaint Then Exit Sub
        InPaint = True

        Dim gTab As BTab, sKey As String

        ' First calculate layout of tabs
        For Each sKey In mTabs
            gTab = mTabs.Item(sKey)
            With gTab
                Dim nHeight As Integer
                Dim oFont As Font = VB6Helper.VB6Helper.ChangeFontStyle(PicTabs.Font, FontStyle.Bold, .Selected)
                Dim sz As SizeF = e.Graphics.MeasureString(.Caption, oFont)
                nHeight = CInt(sz.Height)
                If nHeight > tabmaxheight Then
                    tabmaxheight = nHeight
                End If
            End With
        Next

        'Now everything calculated and paint'em
        For Each sKey In mTabs
            gTab = mTabs.Item(sKey)
            With gTab
                Dim nWidth As Integer
                .Left_Renamed = nx
                Dim oFont As Font = VB6Helper.VB6Helper.ChangeFontStyle(PicTabs.Font, FontStyle.Bold, .Selected)
                Dim sz As SizeF = e.Graphics.MeasureString(.Caption, oFont)
                If .Height <> tabmaxheight Then
                    varHeightChanged = True
                End If
                .Height = tabmaxheight
                nWidth = CInt(sz.Width)
                .Width = CInt(nWidth + 1.5 * .Height)
                nx = CInt(.Left_Renamed + .Width - .Height / 2)
            End With
        Next

        ' A new caption height makes the whole control taller by the same amount, so the base
        ' resize runs to lay it out again.
        If varHeightChanged Then
            mBHeight = tabmaxheight + 3
            mHeight = mBHeight
            MyBase.OnResize(Nothing)
        End If

        ' Get Picture width and adjust if nessesary
        Dim wPic As Integer = PicTabs.Width
        ' The picture must reach past the last tab by its own height, and must also fill the panel
        ' from its current offset so no bare area shows to the right.
        If wPic <= nx + PicTabs.Height Then
            wPic = nx + PicTabs.Height + 1
        End If
        If wPic <= STSplitter.LUPanel.Width - PicTabs.Left Then
            wPic = STSplitter.LUPanel.Width - PicTabs.Left + 1
        End If

        PicTabs.Width = wPic

        'Paint the edge
        e.Graphics.DrawLine(pDarkPen, 0, 0, PicTabs.Width, 0)

        Dim i As Integer
        ' Painted from the oldest selection down, so FromTop(0) is painted last and lies over its
        ' neighbours where their slants overlap.
        For i = mTabs.Count - 1 To 0 Step -1
            Me.tabPaint(i, e)
        Next
        InPaint = False
    End Sub
    ''' <summary>
    ''' Draws one tab as a trapezoid, wide at the top edge and inset by half the height at the
    ''' bottom. Example: Left 0, Width 61, Height 14 gives points (0,0), (7,14), (54,14) and (61,0).
    ''' A selected tab starts at y -1 so it covers the dark edge line.
    ''' </summary>
    Private Sub tabPaint(ByRef Index As Integer, ByVal e As PaintEventArgs)
        Dim gTab As BTab
        Dim tabpolygon(3) As Point

        gTab = mTabs.FromTop(Index)

        If Not IsNothing(gTab) Then
            With gTab

                Dim oFont As Font = VB6Helper.VB6Helper.ChangeFontStyle(PicTabs.Font, FontStyle.Bold, .Selected)

                ' calc the polygone
                tabpolygon(0).X = .Left_Renamed
                tabpolygon(0).Y = If(.Selected, -1, 0)

                tabpolygon(1).X = CInt(.Left_Renamed + .Height / 2)
                tabpolygon(1).Y = .Height

                tabpolygon(2).X = CInt(.Left_Renamed + .Width - .Height / 2)
                tabpolygon(2).Y = .Height

                tabpolygon(3).X = .Left_Renamed + .Width
                tabpolygon(3).Y = If(.Selected, -1, 0)

                If .Selected Then
                    e.Graphics.FillPolygon(bSelectedBrush, tabpolygon)
                Else
                    e.Graphics.FillPolygon(bNotSelectedBrush, tabpolygon)
                End If

                ' The outline is drawn over the fill, so it stays visible.
                e.Graphics.DrawPolygon(pDarkPen, tabpolygon)

                ' Text starts 0.8 of the height in from Left, clear of the slanted side.
                e.Graphics.DrawString(.Caption, oFont, bTextBrush, .Left_Renamed + 0.8 * .Height, If(.Selected, -1, 0))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Tests tabs in FromTop order, the reverse of the painting order, so where slants overlap the
    ''' tab drawn on top wins. The result is the tab's Index, or -1 if no tab is hit.
    ''' </summary>
    Private Function tabsClick(ByVal x As Integer, ByVal y As Integer) As Integer
        Dim i As Integer, nResult As Integer
        nResult = -1
        For i = 0 To mTabs.Count - 1
            If pntInTab(x - STSplitter.LUPanel.Left, y, i) Then
                nResult = mTabs.FromTop(i).Index
                Exit For
            End If
        Next
        tabsClick = nResult
    End Function
    Private Function pntInTab(ByRef x As Integer, ByRef y As Integer, ByRef Index As Integer) As Boolean
        Dim gTab As BTab
        gTab = mTabs.FromTop(Index)
        ' The slanted sides move inward by y/2 at depth y. Example: Left 0, Width 61, Height 14 at
        ' y 10 accepts x from 5 to 56.
        pntInTab = x - y / 2 >= gTab.Left_Renamed And x + y / 2 <= gTab.Left_Renamed + gTab.Width And y >= 0 And y <= gTab.Height
    End Function
    ''' <summary>
    ''' Selecting a tab, or asking for one to be shown, scrolls it into view. A tab left of StartTab
    ''' becomes the start. A tab to the right advances StartTab one tab at a time, until its right
    ''' edge fits in the panel or it becomes the start itself.
    ''' </summary>
    Private Sub Tabs_Notify(ByVal Index As Integer, ByRef sNotify As String) Handles mTabs.Notify
        Select Case sNotify
            Case "ntfyCaption"
            Case "ntfyAdd", "ntfyRemove"
            Case "ntfySelected", "ntfyEnsureVisible"
                If Index < StartTab Then
                    StartTab = Index
                ElseIf Index > StartTab Then
                    ' RePositPic runs inside the loop because the condition reads PicTabs.Left,
                    ' which only changes when the picture box is moved again.
                    Do While mTabs.ItemByIndex(Index).Left_Renamed + mTabs.ItemByIndex(Index).Width + PicTabs.Left > STSplitter.LUPanel.Width And Index > StartTab
                        StartTab = StartTab + 1
                        RePositPic()
                    Loop
                End If
                If sNotify = "ntfySelected" Then
                    ' A selection raises the control's Click event; an ensure-visible request does
                    ' not.
                    OnClick(Nothing)
                End If
        End Select

        ' Every notification, including caption, add and remove, ends by scrolling to StartTab. A
        ' removal can leave StartTab past the last tab, so it is brought back to the last one.
        If StartTab = 0 Then StartTab = Index
        If StartTab > mTabs.Count Then StartTab = mTabs.Count
        RePositPic()
    End Sub
    ''' <summary>
    ''' Only thumb dragging and the end of a scroll are passed on; other scroll event types are
    ''' ignored here.
    ''' </summary>
    Private Sub HorScroll_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HorScroll.Scroll
        Select Case eventArgs.Type
            Case ScrollEventType.ThumbTrack
                HScroll_Scroll(eventSender, eventArgs)
            Case ScrollEventType.EndScroll
                HScroll_Change(eventSender, eventArgs)
        End Select


    End Sub
    Private Sub Tabber2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible And Not isInitialized Then
            UserControl_Initialize()
        End If

    End Sub

    ''' <summary>
    ''' Repeats tabsPaint's placement pass with a fresh Graphics and each tab's stored height,
    ''' without changing heights, so the picture box width fits the panel's new size.
    ''' </summary>
    Private Sub STSplitter_SplitterMoved(ByVal sender As Object, ByVal e As System.EventArgs) Handles STSplitter.SplitterMoved
        If Not mTabs Is Nothing Then
            Dim gTab As BTab, sKey As String
            Dim nx As Integer = 0
            Dim wPic As Integer = PicTabs.Width

            For Each sKey In mTabs
                gTab = mTabs.Item(sKey)
                With gTab
                    Dim nWidth As Integer
                    .Left_Renamed = nx
                    ' The picture box font is switched to bold or regular for each tab before
                    ' measuring, so the measured width matches how tabPaint draws that tab.
                    PicTabs.Font = VB6Helper.VB6Helper.ChangeFontStyle(PicTabs.Font, FontStyle.Bold, .Selected)
                    Using g As Graphics = PicTabs.CreateGraphics
                        nWidth = CInt(g.MeasureString(.Caption, PicTabs.Font).Width)
                    End Using
                    .Width = CInt(nWidth + 1.5 * .Height)
                    nx = CInt(.Left_Renamed + .Width - .Height / 2)
                End With
            Next


            ' Get Picture width and adjust if nessesary
            If wPic <= nx + PicTabs.Height Then
                wPic = nx + PicTabs.Height + 1
            End If
            If wPic <= STSplitter.LUPanel.Width - PicTabs.Left Then
                wPic = STSplitter.LUPanel.Width - PicTabs.Left + 1
            End If

            PicTabs.Width = wPic
        End If


    End Sub
End Class
