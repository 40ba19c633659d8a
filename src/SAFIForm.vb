' When shown modally, this dialog rescales its direct children to the base font, takes the deepest
' open modal dialog as owner, and can dim that owner with a shared overlay. Placement is saved
' under "Dialog." plus the form name on closing and restored at load when RestorePlacement is set.
' Shared fields let nested dialogs share one overlay.
Imports Mellaria.SAF.SAFShared

Public Class SAFIForm
    ''' <summary>
    ''' When Nothing, dialogs use the message box font and show no overlay.
    ''' </summary>
    Public Shared SAFBaseForm As Form
    Private Shared LightBoxCounter As Integer
    Private Shared LightBox As LightBoxForm
    Public Shared LightBoxEnabled As Boolean

    Dim OwnerForm As System.Windows.Forms.IWin32Window

    Dim mCursor As Cursor

    ''' <summary>
    ''' Each direct child keeps its ratio to the form font: new size = Value.Size × child size /
    ''' Font.Size. For example, a form at 8, a child at 12 and Value at 9 give 13.5. Styles are
    ''' OR-ed, children with text "..." are skipped, and nested controls are not visited.
    ''' </summary>
    Protected Sub SetChildsFont(ByVal Value As Font)
        Dim mChild As Control
        Dim lNewFactor As Single
        Dim lChildFontSize As Single
1:      If SAFFormBase.OldScaleMode Then
2:          Return
3:      End If

        ' A failing statement for one child is skipped and the loop continues.
        On Error Resume Next
4:      For Each mChild In Controls
            lChildFontSize = mChild.Font.Size
            lNewFactor = lChildFontSize / Font.Size

5:          If mChild.Font.Name <> Value.Name OrElse mChild.Font.Size <> Value.Size Then
6:              If mChild.Text <> "..." Then
7:                  mChild.Font = New Drawing.Font(Value.FontFamily, Value.Size * lNewFactor, Value.Style Or mChild.Font.Style)
8:              End If
9:          End If
10:     Next
    End Sub

    Overloads Function ShowDialog() As System.Windows.Forms.DialogResult

        If SAFBaseForm IsNot Nothing Then
            SetChildsFont(SAFBaseForm.Font)
        Else
            SetChildsFont(SystemFonts.MessageBoxFont)
        End If
        If Not SAFBaseForm Is Nothing Then
            ' Owning the deepest modal dialog keeps a nested dialog above the one that opened it.
            OwnerForm = GetOwnedForm(SAFBaseForm)
            ShowLightBox(OwnerForm)
            ' Owner puts the dialog in its owner's OwnedForms, where GetOwnedForm looks for it.
            Owner = CType(OwnerForm, Form)
            Return MyBase.ShowDialog(OwnerForm)
        Else
            If Not System.Diagnostics.Debugger.IsAttached Then
                Return MyBase.ShowDialog()
            Else
                Return MyBase.ShowDialog(SAFBaseForm)
            End If
        End If

    End Function

    ''' <summary>
    ''' Follows the first modal owned form at each level and returns the deepest, or f when none is
    ''' modal; main → modal A → modal B gives B. An error enumerating a form's owned forms falls
    ''' back to that form.
    ''' </summary>
    Private Function GetOwnedForm(ByVal f As Form) As Form
        Dim p As Form = Nothing

        Try
            For Each ownedForm In f.OwnedForms
                If ownedForm.Modal Then
                    p = GetOwnedForm(ownedForm)
                    Exit For
                End If
            Next
        Catch
        End Try
        If p Is Nothing Then
            p = f
        End If

        Return p
    End Function
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim mShowMode As FormBorderStyle
        Dim lSetting As String
        Dim lValue As String
        Dim mSize As System.Drawing.Size

        MyBase.OnLoad(e)

        Try

            ' Tool-window styles are swapped for dialog or sizable ones while the stored placement
            ' is applied, then restored. A fixed tool window also gets its original size back. Any
            ' failure keeps the default placement.
            If RestorePlacement Then
                lSetting = "Dialog." & Name
                lValue = SharedSettings.SettingsValue(lSetting, "")

                mShowMode = Me.FormBorderStyle
                Select Case mShowMode 'change the resizestyle of the borderstyle in order to set the max and min size
                    Case FormBorderStyle.FixedToolWindow
                        mSize = Size
                        FormBorderStyle = FormBorderStyle.FixedDialog
                    Case FormBorderStyle.SizableToolWindow
                        FormBorderStyle = FormBorderStyle.Sizable
                End Select
                WindowPlacement.SetPlacement(Handle, lValue)
                FormBorderStyle = mShowMode
                If mShowMode = FormBorderStyle.FixedToolWindow Then
                    Size = mSize
                End If
            End If
        Catch
        End Try
    End Sub
    Protected Overrides Sub DestroyHandle()
        MyBase.DestroyHandle()
    End Sub
    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Dim lName As String
        Dim lValue As String
        Dim lOldBorderStyle As Windows.Forms.FormBorderStyle
        MyBase.OnFormClosing(e)

        Try
            ' Saved whenever a handle exists, even with RestorePlacement off, using the same style
            ' swap as OnLoad.
            If IsHandleCreated Then

                lName = "Dialog." & Name
                lOldBorderStyle = FormBorderStyle
                Select Case lOldBorderStyle
                    Case FormBorderStyle.FixedToolWindow
                        FormBorderStyle = FormBorderStyle.FixedDialog
                    Case FormBorderStyle.SizableToolWindow
                        FormBorderStyle = FormBorderStyle.Sizable
                End Select
                lValue = WindowPlacement.GetPlacement(Handle)

                SharedSettings.SettingsValue(lName, Nothing) = lValue
                FormBorderStyle = lOldBorderStyle
            End If
        Catch

        End Try
    End Sub

    Public Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        If SAFBaseForm IsNot Nothing Then
            SetChildsFont(SAFBaseForm.Font)
            ' With an explicit owner, the overlay still covers SAFBaseForm itself.
            ShowLightBox(SAFBaseForm)
        Else
            SetChildsFont(SystemFonts.MessageBoxFont)
        End If
        If owner Is Nothing Then
            If SAFBaseForm IsNot Nothing Then
                OwnerForm = GetOwnedForm(SAFBaseForm)
            End If
        Else
            ' A managed form is replaced by its deepest modal dialog, while a foreign window
            ' handle is used as given.
            If TypeOf (Control.FromHandle(owner.Handle)) Is Form Then
                OwnerForm = GetOwnedForm(CType(Control.FromHandle(owner.Handle), Form))
            Else
                OwnerForm = owner
            End If
        End If

        If TypeOf OwnerForm Is Form Then Owner = CType(OwnerForm, Form)
        Return MyBase.ShowDialog(OwnerForm)
    End Function

    ''' <summary>
    ''' Returns True only when LightBoxEnabled is set and the owner handle belongs to a managed
    ''' form.
    ''' </summary>
    Private Function ShowLightBox(ByVal owner As System.Windows.Forms.IWin32Window) As Boolean
        Dim r As Boolean = False
        Dim ownerForm As Form = TryCast(Control.FromHandle(owner.Handle), Form)

        ' Nested dialogs share one overlay: each one counts up here and down when it closes, and
        ' the last to close removes it. It starts transparent and fades in.
        If LightBoxEnabled AndAlso ownerForm IsNot Nothing Then
            If LightBoxCounter = 0 Then
                LightBox = New LightBoxForm With {.Dialog = Me, .Bounds = ownerForm.Bounds, .Opacity = 0}
                LightBox.Show(ownerForm)
            End If
            LightBoxCounter += 1
            AddHandler FormClosed, AddressOf HideLightBox
            r = True
        End If
        Return r
    End Function

    Private Sub HideLightBox(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        ' Unhooking first limits each dialog to one decrement for its one increment.
        RemoveHandler FormClosed, AddressOf HideLightBox
        LightBoxCounter -= 1
        If LightBoxCounter = 0 Then
            LightBox.Dispose()
            LightBox = Nothing
        End If
    End Sub
    Public Sub New()
        InitializeComponent()

        ' In OldScaleMode the font is fixed here and SetChildsFont does nothing.
        If SAFFormBase.OldScaleMode Then
            Font = New Drawing.Font(SystemFonts.MessageBoxFont, FontStyle.Regular)
        End If
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
End Class
