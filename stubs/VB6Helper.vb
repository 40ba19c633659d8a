' Stand-in for Mellaria.SAF.VB6Helper.VB6Helper (the sibling library can't be had): the VB6 date
' Format codes that PropSheet's date and time typing uses, and the font style helper of Tabber2.
Imports System.Globalization

Namespace VB6Helper

    Public Class VB6Helper

        ''' <summary>
        ''' Formats a date with VB6 codes, case-insensitive: "/" and ":" are the culture's date and
        ''' time separators, d dd, m mm (minutes after h hh), yy yyyy, h hh, n nn. Other characters
        ''' are kept. A string that reads as a date is formatted; other text comes back as it is.
        ''' </summary>
        Public Shared Function Vb6Format(expression As Object, format As String) As String
            Dim dValue As Date
            If TypeOf expression Is Date Then
                dValue = CDate(expression)
            ElseIf Not Date.TryParse(CStr(expression), dValue) Then
                Return CStr(expression)
            End If

            Dim oCulture As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
            Dim sResult As New System.Text.StringBuilder
            Dim bAfterHour As Boolean
            Dim i As Integer = 0
            Do While i < format.Length
                Dim c As Char = Char.ToLowerInvariant(format(i))
                Dim n As Integer = 1
                Do While i + n < format.Length AndAlso Char.ToLowerInvariant(format(i + n)) = c
                    n += 1
                Loop
                Select Case c
                    Case "d"c
                        sResult.Append(If(n >= 2, dValue.Day.ToString("00"), dValue.Day.ToString()))
                    Case "m"c, "n"c
                        Dim iPart As Integer = If(c = "n"c OrElse bAfterHour, dValue.Minute, dValue.Month)
                        sResult.Append(If(n >= 2, iPart.ToString("00"), iPart.ToString()))
                    Case "y"c
                        sResult.Append(If(n >= 4, dValue.Year.ToString("0000"), (dValue.Year Mod 100).ToString("00")))
                    Case "h"c
                        sResult.Append(If(n >= 2, dValue.Hour.ToString("00"), dValue.Hour.ToString()))
                    Case "/"c
                        sResult.Append(oCulture.DateSeparator, n)
                    Case ":"c
                        sResult.Append(oCulture.TimeSeparator, n)
                    Case Else
                        sResult.Append(format(i), n)
                End Select
                If c = "h"c Then
                    bAfterHour = True
                ElseIf Char.IsLetter(c) Then
                    bAfterHour = False
                End If
                i += n
            Loop
            Return sResult.ToString()
        End Function

        ''' <summary>
        ''' The font with style added (apply True) or removed.
        ''' </summary>
        Public Shared Function ChangeFontStyle(font As Font, style As FontStyle, apply As Boolean) As Font
            Return New Font(font, If(apply, font.Style Or style, font.Style And Not style))
        End Function
    End Class

End Namespace
