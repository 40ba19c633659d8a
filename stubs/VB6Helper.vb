' Stand-in for Mellaria.SAF.VB6Helper.VB6Helper (the sibling library can't be had): the VB6 date
' Format codes that PropSheet's date typing uses, and the font style helper of Tabber2.
Imports System.Globalization

Namespace VB6Helper

    Public Class VB6Helper

        ''' <summary>
        ''' Formats a date with the VB6 codes that PropSheet's date typing uses, case-insensitive:
        ''' "/" and ":" are the culture's date and time separators, d dd, m mm (month), yy yyyy.
        ''' Other characters are kept.
        ''' </summary>
        Public Shared Function Vb6Format(expression As Date, format As String) As String
            Dim oCulture As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
            Dim sResult As New System.Text.StringBuilder
            Dim i As Integer = 0
            Do While i < format.Length
                Dim c As Char = Char.ToLowerInvariant(format(i))
                Dim n As Integer = 1
                Do While i + n < format.Length AndAlso Char.ToLowerInvariant(format(i + n)) = c
                    n += 1
                Loop
                Select Case c
                    Case "d"c
                        sResult.Append(expression.Day.ToString(If(n >= 2, "00", "0")))
                    Case "m"c
                        sResult.Append(expression.Month.ToString(If(n >= 2, "00", "0")))
                    Case "y"c
                        sResult.Append(If(n >= 4, expression.Year.ToString("0000"), (expression.Year Mod 100).ToString("00")))
                    Case "/"c
                        sResult.Append(oCulture.DateSeparator, n)
                    Case ":"c
                        sResult.Append(oCulture.TimeSeparator, n)
                    Case Else
                        sResult.Append(format(i), n)
                End Select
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
