' A semi-transparent overlay form. While it is visible, a timer raises its opacity in small steps
' up to about a quarter, and its window styles keep it from taking focus. Dialog holds a form for
' the caller, and nothing here reads it.
Imports System.Windows.Forms
Partial Public Class LightBoxForm

    Private Const WS_EX_TOOLWINDOW As Integer = &H80
    Private Const WS_EX_NOACTIVATE As Integer = &H8000000
    Private Const WS_EX_TOPMOST As Integer = &H8
    Private WithEvents tTimer As Timer


    Private _Dialog As Form
    Public Property Dialog() As Form
        Get
            Return _Dialog
        End Get
        Set(ByVal value As Form)
            _Dialog = value
        End Set
    End Property

    ''' <summary>
    ''' Outside the designer the window is created as a tool window that is not activated when
    ''' shown, so focus stays where it was.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            If Not Me.DesignMode Then
                cp.ExStyle = cp.ExStyle Or WS_EX_TOOLWINDOW Or WS_EX_NOACTIVATE
            End If
            Return cp
        End Get
    End Property

    Private Sub LightBoxForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Activated
    End Sub

    Private Sub LightBoxForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.VisibleChanged
        If Visible Then
            ' The timer ticks every 30 ms and adds 0.005 each time, so from 0 the opacity reaches
            ' 0.25 after 50 ticks, about 1.5 s. DoEvents lets the form paint first.
            tTimer.Interval = 30
            tTimer.Start()
            System.Windows.Forms.Application.DoEvents()
        Else
            tTimer.Stop()
        End If
    End Sub

    Public Sub New()
        Call MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        tTimer = New Timer
        tTimer.Interval = 100
    End Sub

    Private Sub tTimer_Tick(ByVal sender As Object, _
                            ByVal e As System.EventArgs _
                            ) Handles tTimer.Tick
        ' The cap stops the fade once opacity reaches 0.25, although the timer keeps ticking until
        ' the form is hidden.
        If Opacity < 0.25 Then Opacity = Opacity + 0.005
    End Sub

End Class
