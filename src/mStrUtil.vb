Imports System.Globalization

''' <summary>
''' String helpers for reading text files and writing fixed-width reports.
''' </summary>
Module mStrUtil
    ''' <summary>
    ''' Two line ends, which close a paragraph in the reports.
    ''' </summary>
    Public Const CRCR As String = vbCrLf & vbCrLf

    ''' <summary>
    ''' The line end the text uses: vbCrLf, vbLf or vbCr, in that order of search. A text with no
    ''' line end gives vbCrLf.
    ''' </summary>
    Public Function GetLineEnd(ByVal s As String) As String
        If InStr(s, vbCrLf) > 0 Then Return vbCrLf
        If InStr(s, vbLf) > 0 Then Return vbLf
        If InStr(s, vbCr) > 0 Then Return vbCr
        Return vbCrLf
    End Function

    ''' <summary>
    ''' Splits sLine on sSeparator into trimmed fields. With " " as the separator a run of blanks
    ''' counts as one, and leading or trailing blanks give no field. When nFields is above 0 on
    ''' entry, at most that many fields are taken. On return nFields is the number of fields in
    ''' sParts: "a  b c" with " " gives {"a", "b", "c"} and 3.
    ''' </summary>
    Public Sub LineParser3(ByVal sLine As String, ByRef nFields As Integer, ByRef sParts() As String, ByVal sSeparator As String)
        Dim Fields() As String
        If sSeparator = " " Then
            Fields = sLine.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Else
            Fields = Split(sLine, sSeparator)
        End If
        If nFields > 0 AndAlso Fields.Length > nFields Then ReDim Preserve Fields(nFields - 1)
        For i As Integer = 0 To Fields.Length - 1
            Fields(i) = Trim(Fields(i))
        Next i
        sParts = Fields
        nFields = Fields.Length
    End Sub

    ''' <summary>
    ''' The number in fixed-point with the given decimals, right-aligned in width characters:
    ''' NF(3.14159, 8, 2) gives "    3.14". A number wider than width is not cut.
    ''' </summary>
    Public Function NF(ByVal Value As Double, ByVal Width As Integer, ByVal Decimals As Integer) As String
        Return Value.ToString("F" & Decimals, CultureInfo.InvariantCulture).PadLeft(Width)
    End Function

    ''' <summary>
    ''' The number rounded to a whole number, right-aligned in width characters.
    ''' </summary>
    Public Function NFInt(ByVal Value As Double, ByVal Width As Integer) As String
        Return NF(Value, Width, 0)
    End Function

    ''' <summary>
    ''' The text padded or cut to exactly width characters: left-aligned, or right-aligned when
    ''' bLeft is False. FmtStr(12, 5, False) gives "   12".
    ''' </summary>
    Public Function FmtStr(ByVal Value As Object, ByVal Width As Integer, Optional ByVal bLeft As Boolean = True) As String
        Dim s As String = CStr(Value)
        If s.Length > Width Then Return s.Substring(0, Width)
        Return If(bLeft, s.PadRight(Width), s.PadLeft(Width))
    End Function
End Module
