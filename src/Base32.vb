''' <summary>
''' RFC 4648 Base32, as the game uses it for dossier cache files and battle_results folders.
''' Encoding writes no "=" padding; decoding reads names with or without it.
''' </summary>
Public Class Base32
    Private Const sAlphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ234567"

    ''' <summary>
    ''' bUpperCase False gives the same text in lower case.
    ''' </summary>
    Public Shared Function ToBase32String(ByVal oBytes() As Byte, ByVal bUpperCase As Boolean) As String
        Dim oResult As New System.Text.StringBuilder
        Dim iBuffer As Integer = 0
        Dim iBits As Integer = 0
        For Each b As Byte In oBytes
            iBuffer = ((iBuffer << 8) Or b) And &HFFFF
            iBits += 8
            While iBits >= 5
                iBits -= 5
                oResult.Append(sAlphabet((iBuffer >> iBits) And 31))
            End While
        Next
        If iBits > 0 Then oResult.Append(sAlphabet((iBuffer << (5 - iBits)) And 31))
        If bUpperCase Then Return oResult.ToString
        Return oResult.ToString.ToLower
    End Function

    ''' <summary>
    ''' Throws a FormatException for a character outside the alphabet.
    ''' </summary>
    Public Shared Function FromBase32String(ByVal sText As String) As Byte()
        Dim oResult As New List(Of Byte)
        Dim iBuffer As Integer = 0
        Dim iBits As Integer = 0
        For Each c As Char In sText.TrimEnd("="c).ToUpperInvariant
            Dim iValue As Integer = sAlphabet.IndexOf(c)
            If iValue < 0 Then Throw New FormatException("Invalid Base32 character: " & c)
            iBuffer = ((iBuffer << 5) Or iValue) And &HFFFF
            iBits += 5
            If iBits >= 8 Then
                iBits -= 8
                oResult.Add(CByte((iBuffer >> iBits) And 255))
            End If
        Next
        Return oResult.ToArray
    End Function
End Class
