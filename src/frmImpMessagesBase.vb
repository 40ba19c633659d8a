''' <summary>
''' Shows a block of text: the caller assigns Messages, which replaces the text box contents, and
''' OK, or Enter since OK is the accept button, closes the form.
''' </summary>
Public Class frmImpMessagesBase
    Inherits SAFFormBase

    Public WriteOnly Property Messages() As String
        Set(ByVal Value As String)
            txtMessages.Text = Value
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub


    Private Sub frmImpMessages_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    End Sub


End Class
