Imports System.Reflection

<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' What a user's mouse and keyboard would do, sent to the controls as Windows Forms sends it.
''' </summary>
Module TestHelpers
    ''' <summary>
    ''' Calls the control's protected On(eventName) handler with e.
    ''' </summary>
    Sub Raise(ctl As Control, eventName As String, e As EventArgs)
        ctl.GetType().GetMethod("On" & eventName, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(ctl, {e})
    End Sub

    Sub Mouse(ctl As Control, eventName As String, x As Integer, y As Integer)
        Raise(ctl, eventName, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    Private Sub Send(ctl As Control, msg As Integer, wParam As Integer, lParam As Integer)
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {Message.Create(ctl.Handle, msg, New IntPtr(wParam), New IntPtr(lParam))})
    End Sub

    ''' <summary>
    ''' Types each character as a WM_CHAR message.
    ''' </summary>
    Sub TypeText(ctl As Control, text As String)
        For Each c As Char In text
            Send(ctl, &H102, AscW(c), 0)
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A left click as WM_LBUTTONDOWN and WM_LBUTTONUP messages.
    ''' </summary>
    Sub Click(ctl As Control, x As Integer, y As Integer)
        Send(ctl, &H201, 1, y << 16 Or x)
        Send(ctl, &H202, 0, y << 16 Or x)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The first control of type T below parent.
    ''' </summary>
    Function FindChild(Of T As Control)(parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return CType(child, T)
            Dim found As T = FindChild(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Closes the next modal dialog that opens with Cancel, as its Cancel button would.
    ''' </summary>
    Sub CancelNextDialog()
        Dim timer As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                   If dialog IsNot Nothing Then
                                       timer.Dispose()
                                       dialog.DialogResult = DialogResult.Cancel
                                   End If
                               End Sub
    End Sub

    Function ShowInForm(ctl As Control, Optional width As Integer = 600, Optional height As Integer = 400) As Form
        Dim f As New Form With {.ClientSize = New Size(width, height)}
        f.Controls.Add(ctl)
        f.Show()
        Application.DoEvents()
        Return f
    End Function
End Module
