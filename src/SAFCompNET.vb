' Gives the input controls a look that follows the shared SAFFormBase.FlatStyle setting. Each
' control reads that setting once in its constructor and picks flat or standard styling, so it
' must be set before the controls are created. In flat mode the combo box also paints its own
' border. SAFInputBoxItemProps bundles the controls and flags that describe one input item.
Imports Mellaria.SAF.SAFShared



Public Class SAFIButton : Inherits System.Windows.Forms.Button

    Public Sub New()
        Me.BackColor = System.Windows.Forms.Control.DefaultBackColor

        Me.UseVisualStyleBackColor = True
        ' Only Flat carries over; any other shared value, such as Popup or System, falls back to
        ' Standard.
        If SAFFormBase.FlatStyle = Windows.Forms.FlatStyle.Flat Then
            Me.FlatStyle = Windows.Forms.FlatStyle.Flat
        Else
            Me.FlatStyle = Windows.Forms.FlatStyle.Standard
        End If
    End Sub
	
    ''' <summary>
    ''' Read on each query rather than once, so the dotted focus rectangle is hidden whenever the
    ''' shared setting is Flat.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            If SAFFormBase.FlatStyle = Windows.Forms.FlatStyle.Flat Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

	Private Sub InitializeComponent()
		Me.SuspendLayout()
		'
		'SAFIButton
		'
		Me.ResumeLayout(False)

	End Sub
End Class

Public Class SAFICheckBox : Inherits System.Windows.Forms.CheckBox

    Public Sub New()
        If SAFFormBase.FlatStyle = Windows.Forms.FlatStyle.Flat Then
            Me.FlatStyle = Windows.Forms.FlatStyle.Flat
        Else
            Me.FlatStyle = Windows.Forms.FlatStyle.Standard
        End If
    End Sub


End Class

Public Class SAFIComboBox : Inherits System.Windows.Forms.ComboBox
    Private Const WM_PAINT As Integer = &HF
    ''' <summary>
    ''' Starts black from the constructor; the setter does not repaint, so a change shows at the
    ''' next paint message.
    ''' </summary>
    Dim _BorderColor As Color

    Public Property BorderColor As Color
        Get
            Return _BorderColor
        End Get
        Set(value As Color)
            _BorderColor = value
        End Set
    End Property

    Public Sub New()
        BorderColor = Drawing.Color.Black

        If SAFFormBase.FlatStyle = Windows.Forms.FlatStyle.Flat Then
            Me.FlatStyle = Windows.Forms.FlatStyle.Flat
        Else
            Me.FlatStyle = Windows.Forms.FlatStyle.Standard
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        ' The base control paints first, then a one-pixel solid border in BorderColor is drawn
        ' over its outer edge, e.g. rectangle 0,0,121,21 for a 121 by 21 box. This checks the
        ' control's own FlatStyle, not the shared one.
        If Me.FlatStyle = FlatStyle.Flat AndAlso m.Msg = WM_PAINT Then

            Using borderGraphics As Graphics = Graphics.FromHwnd(Handle)
                Dim borderRect As Rectangle = New Rectangle(0, 0, Me.Width, Me.Height)
                ControlPaint.DrawBorder(borderGraphics, borderRect, Me.BorderColor, ButtonBorderStyle.Solid)
            End Using
        End If
    End Sub

End Class

Public Class SAFITextBox : Inherits System.Windows.Forms.TextBox
    Public Sub New()
        ' TextBox has no FlatStyle, so flat mode becomes a single-line border and standard mode
        ' the sunken 3D one.
        If SAFFormBase.FlatStyle = Windows.Forms.FlatStyle.Flat Then
            Me.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Else
            Me.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        End If

    End Sub

End Class

Public Class SAFIRadioButton : Inherits System.Windows.Forms.RadioButton
    Public Sub New()
        If SAFFormBase.FlatStyle = Windows.Forms.FlatStyle.Flat Then
            Me.FlatStyle = Windows.Forms.FlatStyle.Flat
        Else
            Me.FlatStyle = Windows.Forms.FlatStyle.Standard
        End If
    End Sub


End Class

Public Class SAFInputBoxItemProps
    Public Index As Integer
    Public SelectOnly As Boolean
    Public Type As String = ""
    Public CallbackOnChange As Boolean
    Public LinkedButton As SAFIButton
    Public ItemControl As Control
    Public ItemLabel As Label
    Public ParentControl As Control

    ''' <summary>
    ''' Type defaults to an empty string, so an item shows as blank in a list until a type is
    ''' assigned.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Type
    End Function
End Class
