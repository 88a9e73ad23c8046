''' <summary>
''' Builds a random password from a repeating pattern of character classes. Sixteen digits from
''' NextSecureInt are paired into two-digit numbers, and each number, taken modulo 26, becomes a
''' lowercase letter, an uppercase letter, a decimal number or, with symbols enabled, a special
''' character. The result is cut to the maximum length, then padded by recursive calls until it
''' reaches the minimum.
''' </summary>
Public Class PwdGenerator

    Public Shared Function Generate(Optional ByVal MinimumLength As Integer = 10, Optional ByVal MaximumLength As Integer = 32, Optional ByVal IncSymbols As Boolean = True) As String
        Static _specialCharacters() As Char = {"!", "@", "$", "*", "-", ".", "_"}

        Dim workString As String = String.Empty
        Dim randNumWorkList As New List(Of String)
        Dim strChunk As String = String.Empty
        Dim idx As Integer = 0

        Dim RandomNumber As Integer = 0

        ' Static, so it keeps its value across all calls, including the recursive padding calls,
        ' and consecutive symbol picks differ.
        Static lastSpecial As Integer = 0

        Dim nGroups As Integer = 3

        If MaximumLength = 0 OrElse MinimumLength = 0 Then
            Throw New ApplicationException("Both Minimum length and Maximum length must be greater than zero.")
        ElseIf MaximumLength < MinimumLength Then
            Throw New ApplicationException("Maximum length must greater than or equal to Minimum length.")
        End If

        For digit As Integer = 1 To 16
            workString &= NextSecureInt(10).ToString
        Next

        Dim digitChars = workString.ToCharArray
        ' Only pairs added inside this loop reach the list, so sixteen digits give seven entries.
        For Each nChar As Char In digitChars
            If strChunk = String.Empty OrElse strChunk.Length = 1 Then
                strChunk &= nChar
            Else
                randNumWorkList.Add(strChunk)
                strChunk = nChar
            End If
        Next

        If IncSymbols Then nGroups = 4

        workString = String.Empty

        For idx = 0 To randNumWorkList.Count - 1
            RandomNumber = Convert.ToInt32(randNumWorkList(idx))
            ' Each entry is 00 to 99; for example 57 mod 26 gives 5, which becomes f, F or "5"
            ' depending on position.
            RandomNumber = RandomNumber Mod 26
            Select Case idx Mod nGroups
                Case 0
                    workString &= Chr(Asc("a") + RandomNumber)
                Case 1
                    workString &= Chr(Asc("A") + RandomNumber)
                Case 2
                    workString &= RandomNumber.ToString
                Case 3
                    Dim rnd As Integer = NextSecureInt(_specialCharacters.Length)
                    Do While lastSpecial = rnd
                        rnd = NextSecureInt(_specialCharacters.Length)
                    Loop
                    lastSpecial = rnd
                    workString &= _specialCharacters(rnd)
            End Select
        Next

        If workString.Length > MaximumLength Then workString = workString.Substring(0, MaximumLength)
        Do While workString.Length < MinimumLength
            ' Asking for at most the missing count keeps the padding from overshooting the
            ' minimum.
            workString &= Generate(1, MinimumLength - workString.Length, IncSymbols)
        Loop
        Return workString
    End Function

    Private Shared Function NextSecureInt(ByVal maxValue As Integer) As Integer
        Dim buffer(3) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
            rng.GetBytes(buffer)
        End Using
        ' Four random bytes, read as an unsigned 32-bit value, are reduced into 0 to maxValue - 1.
        Return CInt(BitConverter.ToUInt32(buffer, 0) Mod CUInt(maxValue))
    End Function

End Class
