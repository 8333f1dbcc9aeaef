' Replacement for the maker's Renbenex.Utils library, which can't be had: the identity number rule.
Namespace Utils
    Public Module mFunctions
        Public Function CheckTCKimlikNo(no As String, a As Boolean, b As Boolean) As Boolean
            If Not Text.RegularExpressions.Regex.IsMatch(no, "^[1-9][0-9]{10}\z") Then Return False
            Dim d = no.Select(Function(c) AscW(c) - 48).ToArray
            Return d(9) = ((7 * (d(0) + d(2) + d(4) + d(6) + d(8)) - (d(1) + d(3) + d(5) + d(7))) Mod 10 + 10) Mod 10 AndAlso d(10) = d.Take(10).Sum Mod 10
        End Function
    End Module
End Namespace
