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

    ''' <summary>
    ''' Types each character as a WM_CHAR message.
    ''' </summary>
    Sub TypeText(ctl As Control, text As String)
        Dim wndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each c As Char In text
            wndProc.Invoke(ctl, {Message.Create(ctl.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero)})
        Next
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

    Function ShowInForm(ctl As Control, Optional width As Integer = 600, Optional height As Integer = 400) As Form
        Dim f As New Form With {.ClientSize = New Size(width, height)}
        f.Controls.Add(ctl)
        f.Show()
        Application.DoEvents()
        Return f
    End Function
End Module
