''' <summary>
''' Kontrola struktury polskiego numeru NIP.
''' </summary>
Public Module JK_NIP

    ''' <summary>
    ''' True dla dziesięciu cyfr (myślniki i spacje pomijane), których suma ważona wagami
    ''' 6 5 7 2 3 4 5 6 7 modulo 11 równa się ostatniej cyfrze.
    ''' </summary>
    Public Function JK_Sprawdz_NIP(ByVal _NIP As String) As Boolean
        Dim _Cyfry As String = (_NIP & "").Replace("-", "").Replace(" ", "")
        If _Cyfry.Length <> 10 OrElse Not _Cyfry.All(Function(z) z >= "0"c AndAlso z <= "9"c) Then
            Return False
        End If

        Dim _Wagi As Integer() = {6, 5, 7, 2, 3, 4, 5, 6, 7}
        Dim _Suma As Integer = 0
        For i As Integer = 0 To 8
            _Suma += _Wagi(i) * Val(_Cyfry(i))
        Next

        Return _Suma Mod 11 = Val(_Cyfry(9))
    End Function

End Module
