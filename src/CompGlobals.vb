' Translates keyboard shortcuts between a stored "code,mask" string and a readable name made of
' modifier and key names joined by "+". The names come from Windows' GetKeyNameText, so they
' follow the system language. The mask uses 1 for Shift, 2 for Ctrl and 4 for Alt in both
' directions. The module also holds a folder-picker wrapper and a design-time check.
Option Compare Text

Imports System.Text
Imports Mellaria.SAF.VB6Helper

Module CompGlobals
       
    Private Const VK_CONTROL As Short = &H11S
    Private Const VK_SHIFT As Short = &H10S
    Private Const VK_MENU As Short = &H12S
    
    Public strYes As String
    Public strNo As String

    Private Const XPST As Boolean = True
    Private Const MapVKtoScan As Win32.MapVirtualKeyMapTypes = Win32.MapVirtualKeyMapTypes.MAPVK_VK_TO_VSC
    
    <DebuggerNonUserCode>
    Function InSAFDesign(ctl As Windows.Forms.Form) As Boolean
        Return System.Reflection.Assembly.GetExecutingAssembly().Location.Contains("VisualStudio")
    End Function
    
    Public Enum BorderStyles
        None
        Fixed_Single
    End Enum
    
    Public Enum BackStyleConstants
        Transparent = 0
        OPAQUE = 1
    End Enum
    
    Public Function GetKeyName(KeyCode As Integer, Shift As Short) As String
        Dim fullKeyName As String
        
        fullKeyName = ""

        On Error GoTo ErrNoKey
        ' A zero key code returns Nothing. Modifiers are added in the fixed order Ctrl, Shift,
        ' Alt, so mask 3 gives the Ctrl name, "+", the Shift name, "+", then the key name.
        If KeyCode Then
            If (Shift And 2) Then fullKeyName = CtrlName() & "+"
            If (Shift And 1) Then fullKeyName = fullKeyName & ShiftName() & "+"
            If (Shift And 4) Then fullKeyName = fullKeyName & AltName() & "+"
            GetKeyName = fullKeyName & GetVKeyName(KeyCode)
        End If
ErrNoKey:
    End Function
    Public Function GetKeyNameS(ByRef KeyShift As String) As String
        Dim KeyAr() As String
        
        On Error GoTo ErrNoKey
        ' Only text containing a comma is read, so "65,2" becomes GetKeyName(65, 2); a value that
        ' cannot be converted ends at ErrNoKey and returns Nothing.
        If KeyShift Like "*,*" Then
            KeyAr = Split(KeyShift, ",")
            GetKeyNameS = GetKeyName(CShort(KeyAr(0)), CShort(KeyAr(1)))
        End If
ErrNoKey:
    End Function
    Public Function ParseKeyName(ByRef KeyName As String) As String
        Dim keyAr() As String
        Dim fKeyCode As Integer
        Dim fString As String
        Dim fModifiers As Integer
        Dim i As Integer
        
        On Error GoTo ErrBadKey
        keyAr = Split(Trim(KeyName), "+")
        
        fModifiers = 0
        fKeyCode = 0
        ' Every part except the last is checked against the modifier names, and Option Compare
        ' Text makes that match ignore case.
        For i = LBound(keyAr) To UBound(keyAr) - 1
            If Trim(keyAr(i)) = ShiftName() Then fModifiers = fModifiers Or 1
            If Trim(keyAr(i)) = CtrlName() Then fModifiers = fModifiers Or 2
            If Trim(keyAr(i)) = AltName() Then fModifiers = fModifiers Or 4
        Next
        
        fString = Trim(keyAr(UBound(keyAr)))
        
        ' A single character is mapped through the keyboard layout. If its code has no key name,
        ' the modifiers are dropped, so nothing is returned. "F5" gives 111 + 5 = 116.
        If Len(fString) = 1 Then
            fKeyCode = GetKeyCode(CChar(fString))
            If GetVKeyName(fKeyCode) = "" Then fModifiers = 0
        ElseIf Left(fString, 1) = "F" Then
            fKeyCode = 111 + CShort(Mid(fString, 2))
        ElseIf Double.TryParse(fString, Nothing) Then
            fKeyCode = AscW(fString)
        Else
            fModifiers = 0
        End If
        
        ' A key without a modifier returns Nothing, so only shortcuts with Ctrl, Shift or Alt come
        ' back as "code,mask"; the Ctrl name followed by "+F5" gives "116,2".
        If fModifiers Then
            ParseKeyName = CStr(fKeyCode) & "," & CStr(fModifiers)
        End If
ErrBadKey:
    End Function
    
    Public Function GetVKeyName(ByRef vKeyCode As Integer) As String
        Dim buff As StringBuilder
        
        On Error GoTo ErrNoVirtKey
        buff = New StringBuilder(32)
        Win32.GetKeyNameText(MakelParam(CUInt(vKeyCode)), buff, buff.Capacity)
        Return buff.ToString()
ErrNoVirtKey:
    End Function
    
    Private Function MakelParam(ByRef vKeyCode As UInteger) As Integer
        Dim scanCode As UInteger

        On Error GoTo ErrBadVKC
        ' Builds the lParam that GetKeyNameText expects by multiplying the scan code by 65536,
        ' which shifts it into bits 16 and up. Bit 24, the extended-key flag, is added for virtual
        ' keys 33 to 46 (Page Up through Delete) so they are named apart from the numeric keypad
        ' keys.
        scanCode = Win32.MapVirtualKey(vKeyCode, Win32.MapVirtualKeyMapTypes.MAPVK_VK_TO_VSC)
        scanCode = scanCode * 65536
        scanCode = scanCode + vKeyCode

        If vKeyCode >= 33 And vKeyCode <= 46 Then scanCode = scanCode + 16777216
        Return scanCode
ErrBadVKC:
    End Function
    
    Private Function CtrlName() As String
        Static m_ctrlName As String

        On Error GoTo ErrCName

        ' The name is looked up once and kept in a static; an empty result is looked up again on
        ' the next call.
        If Len(m_ctrlName) = 0 Then
            m_ctrlName = GetVKeyName(VK_CONTROL)
        End If
        Return m_ctrlName
ErrCName:
    End Function
    
    Private Function ShiftName() As String
        Static m_shiftName As String

        On Error GoTo ErrCName

        If Len(m_shiftName) = 0 Then
            m_shiftName = GetVKeyName(VK_SHIFT)
        End If
        Return m_shiftName
ErrCName:
    End Function
    
    Private Function AltName() As String
        Static m_altName As String

        On Error GoTo ErrCName

        If Len(m_altName) = 0 Then
            m_altName = GetVKeyName(VK_MENU)
        End If
        Return m_altName
ErrCName:
    End Function
    
    Public Function GetKeyCode(sChar As Char) As Integer
        Dim vKScan As Short

        On Error GoTo ErrnoChar

        vKScan = Win32.VkKeyScanW(sChar)
        ' VkKeyScanW puts the virtual key in the low byte and the shift state in the high byte.
        ' Only the virtual key is kept, and a failed lookup of -1 becomes 255.
        Return vKScan And 255
ErrnoChar:
    End Function
            
    'modified to use updated style folder browser dialog
    Public Function BrowseForFolder(Owner As IWin32Window, DialogTitle As String, ByRef InitDir As String, Optional ByVal NewFolder As Boolean = False) As Boolean
        Dim foldBrowser As FolderBrowserDialog

        foldBrowser = New FolderBrowserDialog
        With foldBrowser
            .SelectedPath = InitDir
            .ShowNewFolderButton = NewFolder
            ' Only Cancel counts as refusal; any other result copies the chosen path back into
            ' InitDir and returns True.
            If .ShowDialog(Owner) = Windows.Forms.DialogResult.Cancel Then
                Return False
            Else
                InitDir = .SelectedPath
                Return True

            End If
        End With

    End Function
    
    <DebuggerNonUserCode>
    Function InSAFDesign(ctl As System.Windows.Forms.UserControl) As Boolean
        Return System.Reflection.Assembly.GetExecutingAssembly().Location.Contains("VisualStudio")
    End Function

End Module
