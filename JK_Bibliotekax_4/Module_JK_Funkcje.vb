''' <summary>
''' Drobne funkcje pomocnicze programu.
''' </summary>
Public Module Module_JK_Funkcje

    ''' <summary>
    ''' Dopisuje znak na końcu tekstu, gdy tekst się nim nie kończy: ("c:\dane", "\") daje "c:\dane\".
    ''' </summary>
    Public Function JK_LastChar(ByVal _Tekst As String, ByVal _Znak As String) As String
        If _Tekst.EndsWith(_Znak) Then
            Return _Tekst
        End If
        Return _Tekst & _Znak
    End Function

    ''' <summary>
    ''' Wartość domyślna dla Nothing i DBNull, inaczej sama wartość.
    ''' </summary>
    Public Function JK_Null(ByVal _Wartosc As Object, ByVal _Domyslna As Object) As Object
        If _Wartosc Is Nothing OrElse IsDBNull(_Wartosc) Then
            Return _Domyslna
        End If
        Return _Wartosc
    End Function

    ''' <summary>
    ''' Mniejsza z dwóch wartości.
    ''' </summary>
    Public Function JK_MIN(ByVal _A As Object, ByVal _B As Object) As Object
        If _B < _A Then
            Return _B
        End If
        Return _A
    End Function

    ''' <summary>
    ''' Pozwala oknu obsłużyć zaległe komunikaty w czasie długiej pracy.
    ''' </summary>
    Public Sub oo()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Koduje tekst kluczem: każdy znak przesunięty o kod znaku klucza, wynik w Base64.
    ''' Drugi argument True - kodowanie (jedyne, jakie program wywołuje).
    ''' </summary>
    Public Function JK_Kr(ByVal _Tekst As String, ByVal _Koduj As Boolean, ByVal _Klucz As String) As String
        Dim _Znaki As Char() = _Tekst.ToCharArray
        If _Klucz <> "" Then
            For i As Integer = 0 To _Znaki.Length - 1
                _Znaki(i) = ChrW((AscW(_Znaki(i)) + AscW(_Klucz(i Mod _Klucz.Length))) And &HFFFF)
            Next
        End If
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(_Znaki))
    End Function

End Module
