' Stand-in for Mellaria.SAF.VB6Helper.Win32 (the sibling library can't be had): the three user32
' keyboard calls that CompGlobals makes, answered from a US keyboard layout table, since this
' machine has no user32.
Imports System.Text

Namespace VB6Helper

    Public Class Win32

        Public Enum MapVirtualKeyMapTypes As UInteger
            MAPVK_VK_TO_VSC = 0
        End Enum

        Private Shared ReadOnly mScanCodes As New Dictionary(Of UInteger, UInteger)
        ' Key names by scan code; an extended key's name is filed under scan code + 256.
        Private Shared ReadOnly mNames As New Dictionary(Of Integer, String)
        ' Unshifted and shifted characters of the US keys, paired by position with their keys.
        Private Const US_PLAIN As String = "0123456789abcdefghijklmnopqrstuvwxyz ;=,-./`[\]'"
        Private Const US_SHIFT As String = ")!@#$%^&*(ABCDEFGHIJKLMNOPQRSTUVWXYZ :+<_>?~{|}"""
        ' The keys of the punctuation characters at the end of US_PLAIN, in the same order.
        Private Shared ReadOnly mOemKeys() As UInteger = {186, 187, 188, 189, 190, 191, 192, 219, 220, 221, 222}

        Shared Sub New()
            AddKey(8, 14, "Backspace") : AddKey(9, 15, "Tab") : AddKey(13, 28, "Enter")
            AddKey(16, 42, "Shift") : AddKey(17, 29, "Ctrl") : AddKey(18, 56, "Alt")
            AddKey(20, 58, "Caps Lock") : AddKey(27, 1, "Esc") : AddKey(32, 57, "Space")
            ' Navigation keys share their scan codes with the number pad; the extended flag tells
            ' them apart.
            AddKey(33, 73, "Num 9", "Page Up") : AddKey(34, 81, "Num 3", "Page Down")
            AddKey(35, 79, "Num 1", "End") : AddKey(36, 71, "Num 7", "Home")
            AddKey(37, 75, "Num 4", "Left") : AddKey(38, 72, "Num 8", "Up")
            AddKey(39, 77, "Num 6", "Right") : AddKey(40, 80, "Num 2", "Down")
            AddKey(45, 82, "Num 0", "Insert") : AddKey(46, 83, "Num Del", "Delete")
            Dim numPad() As UInteger = {82, 79, 80, 81, 75, 76, 77, 71, 72, 73}
            For i As Integer = 0 To 9
                AddKey(CUInt(48 + i), CUInt(If(i = 0, 11, i + 1)), CStr(i))
                AddKey(CUInt(96 + i), numPad(i), "Num " & i)
            Next
            AddKey(106, 55, "Num *") : AddKey(107, 78, "Num +") : AddKey(109, 74, "Num -")
            AddKey(110, 83, "Num Del") : AddKey(111, 53, "/", "Num /")
            Dim letters() As UInteger = {30, 48, 46, 32, 18, 33, 34, 35, 23, 36, 37, 38, 50, 49, 24, 25, 16, 19, 31, 20, 22, 47, 17, 45, 21, 44}
            For i As Integer = 0 To 25
                AddKey(CUInt(65 + i), letters(i), ChrW(65 + i))
            Next
            For i As Integer = 1 To 12
                AddKey(CUInt(111 + i), CUInt(If(i <= 10, 58 + i, 76 + i)), "F" & i)
            Next
            Dim oemScans() As UInteger = {39, 13, 51, 12, 52, 53, 41, 26, 43, 27, 40}
            For i As Integer = 0 To mOemKeys.Length - 1
                AddKey(mOemKeys(i), oemScans(i), US_PLAIN.Substring(37 + i, 1))
            Next
        End Sub

        Private Shared Sub AddKey(vk As UInteger, scan As UInteger, name As String, Optional extendedName As String = Nothing)
            mScanCodes(vk) = scan
            If Not mNames.ContainsKey(CInt(scan)) Then mNames(CInt(scan)) = name
            If extendedName IsNot Nothing Then mNames(CInt(scan) + 256) = extendedName
        End Sub

        ''' <summary>
        ''' The scan code of a virtual key, or 0 for a key the layout lacks.
        ''' </summary>
        Public Shared Function MapVirtualKey(code As UInteger, mapType As MapVirtualKeyMapTypes) As UInteger
            Dim scan As UInteger
            If mapType = MapVirtualKeyMapTypes.MAPVK_VK_TO_VSC AndAlso mScanCodes.TryGetValue(code, scan) Then Return scan
            Return 0
        End Function

        ''' <summary>
        ''' Writes the name of the key whose scan code is in bits 16-23 of lParam (bit 24 the
        ''' extended flag) to buffer, cut to size - 1 characters, and returns its length.
        ''' </summary>
        Public Shared Function GetKeyNameText(lParam As Integer, buffer As StringBuilder, size As Integer) As Integer
            Dim scan As Integer = (lParam >> 16) And &HFF
            Dim name As String = Nothing
            If ((lParam >> 24) And 1) = 0 OrElse Not mNames.TryGetValue(scan + 256, name) Then
                If Not mNames.TryGetValue(scan, name) Then name = ""
            End If
            If name.Length > size - 1 Then name = name.Substring(0, Math.Max(size - 1, 0))
            buffer.Length = 0
            buffer.Append(name)
            Return name.Length
        End Function

        ''' <summary>
        ''' The virtual key of a character in the low byte and the shift state (1 Shift) in the high
        ''' byte, or -1 when no key of the layout types it.
        ''' </summary>
        Public Shared Function VkKeyScanW(ch As Char) As Short
            Dim iShift As Integer = 0
            Dim iPos As Integer = US_PLAIN.IndexOf(ch)
            If iPos < 0 Then
                iPos = US_SHIFT.IndexOf(ch)
                iShift = 256
            End If
            If iPos < 0 Then
                Select Case AscW(ch)
                    Case 8, 9, 13, 27
                        Return CShort(AscW(ch))
                End Select
                Return -1
            End If
            Dim vk As Integer
            If iPos < 36 Then
                vk = AscW(Char.ToUpperInvariant(US_PLAIN(iPos)))
            ElseIf iPos = 36 Then
                vk = 32
            Else
                vk = CInt(mOemKeys(iPos - 37))
            End If
            Return CShort(vk + iShift)
        End Function
    End Class

End Namespace
