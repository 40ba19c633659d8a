' Holds application-wide UI settings in shared properties and wires F1 help for each form. The
' SAFI controls read FlatStyle, and Load applies BackgroundColor as the form's back color. The
' constructor recomputes BackgroundColor on every construction. HelpContextID stores the topic id
' that ShowHelp opens when the F1 handler calls it.
Imports Mellaria.SAF.SAFShared

Public Class SAFFormBase
    Private tHelpContextID As Integer
    Private bClosedFromCode As Boolean
    Public Shared Property MyHelpNamespace As String
    Public Shared Property BackgroundColor As Integer
    Public Shared Property FlatStyle As FlatStyle = Windows.Forms.FlatStyle.Standard
    Public Shared Property OldScaleMode As Boolean
    Public Shared Property SharedSettings As SAFSettings

    Private _RestorePlacement As Boolean
    Public Property RestorePlacement() As Boolean
        Get
            Return _RestorePlacement
        End Get
        Set(ByVal value As Boolean)
            _RestorePlacement = value
        End Set
    End Property

    ReadOnly Property IsClosedFromCode As Boolean
        Get
            Return bClosedFromCode
        End Get
    End Property

    Private _BackColorHint As System.Drawing.Color
    Public Overridable Property BackColorHint() As System.Drawing.Color
        Get
            Return _BackColorHint
        End Get
        Set(value As System.Drawing.Color)
            _BackColorHint = value
        End Set
    End Property

    ''' <summary>
    ''' Opens the table of contents and then the stored topic id. A temporary form serves as parent
    ''' and is disposed afterwards. Nothing happens when no namespace is set.
    ''' </summary>
    Public Sub ShowHelp()
        Using UserForm As New Form()
            If MyHelpNamespace <> "" Then
                System.Windows.Forms.Help.ShowHelp(UserForm, MyHelpNamespace, HelpNavigator.TableOfContents)
                System.Windows.Forms.Help.ShowHelp(UserForm, MyHelpNamespace, HelpNavigator.TopicId, Convert.ToString(tHelpContextID))
            End If
        End Using
    End Sub

    Public Property HelpContextID() As Integer
        Get
            Return tHelpContextID
        End Get
        Set(ByVal value As Integer)
            tHelpContextID = value
            Help.HelpNamespace = MyHelpNamespace
            Help.SetHelpKeyword(Me, Convert.ToString(tHelpContextID))
            Help.SetHelpNavigator(Me, HelpNavigator.TopicId)
            ' SetShowHelp False keeps the provider from opening help itself, so F1 is left to the
            ' KeyDown handler.
            Help.SetShowHelp(Me, False)
        End Set
    End Property

    ''' <summary>
    ''' IsClosedFromCode is True only while the base Close runs, so closing handlers can tell a
    ''' Close call from a user close. On Error Resume Next makes sure the flag is reset even if
    ''' Close fails.
    ''' </summary>
    Public Shadows Sub Close()
        On Error Resume Next
1:      bClosedFromCode = True
2:      MyBase.Close()
3:      bClosedFromCode = False
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        If Application.RenderWithVisualStyles Then
            ' Each new form overwrites the shared value, using the Window color under visual
            ' styles and Control otherwise, stored as an OLE integer.
            BackgroundColor = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window)
        Else
            BackgroundColor = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)
        End If
    End Sub

    Private Sub SAFFormBase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ShowHelp()
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub SAFFormBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = System.Drawing.ColorTranslator.FromOle(BackgroundColor)
    End Sub
End Class
