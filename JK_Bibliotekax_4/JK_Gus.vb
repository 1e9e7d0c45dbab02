''' <summary>
''' Klient usługi rejestru GUS (SOAP 1.2) pod adresem "GUS_Adres" z kluczem "GUS_Klucz" z App.config.
''' </summary>
Public Module JK_Gus

    Public Enum ParWyszukiwaniaWiele
        WgNumeruNIP
    End Enum

    Private Const _Usluga As String = "http://CIS/BIR/PUBL/2014/07"

    ''' <summary>
    ''' Wysyła kopertę SOAP 1.2 z akcją _Akcja (i nagłówkiem HTTP "sid", gdy podany) i zwraca tekst
    ''' elementu &lt;_Akcja&gt;Result odpowiedzi.
    ''' </summary>
    Private Function Wywolaj(ByVal _Akcja As String, ByVal _Tresc As String, ByVal _Sid As String) As String
        Dim _Adres As String = ConfigurationManager.AppSettings("GUS_Adres")
        Dim _Koperta As String = "<soap:Envelope xmlns:soap=""http://www.w3.org/2003/05/soap-envelope"" xmlns:ns=""" & _Usluga & """ xmlns:dat=""" & _Usluga & "/DataContract"">" &
            "<soap:Header xmlns:wsa=""http://www.w3.org/2005/08/addressing""><wsa:To>" & _Adres & "</wsa:To><wsa:Action>" & _Usluga & "/IUslugaBIRzewnPubl/" & _Akcja & "</wsa:Action></soap:Header>" &
            "<soap:Body><ns:" & _Akcja & ">" & _Tresc & "</ns:" & _Akcja & "></soap:Body></soap:Envelope>"

        Using _Klient As New WebClient
            _Klient.Encoding = System.Text.Encoding.UTF8
            _Klient.Headers(HttpRequestHeader.ContentType) = "application/soap+xml; charset=utf-8"
            If _Sid <> "" Then
                _Klient.Headers("sid") = _Sid
            End If
            Dim _Odpowiedz As String = _Klient.UploadString(_Adres, _Koperta)
            ' Odpowiedź może przyjść w częściach MIME: koperta jest od "<s:Envelope" (dowolny prefiks).
            Dim _Poczatek As Integer = _Odpowiedz.LastIndexOf("<", _Odpowiedz.IndexOf(":Envelope"))
            Dim _Koniec As Integer = _Odpowiedz.LastIndexOf("Envelope>") + 9
            Dim _Xml As XDocument = XDocument.Parse(_Odpowiedz.Substring(_Poczatek, _Koniec - _Poczatek))
            Return _Xml.Descendants().First(Function(x) x.Name.LocalName = _Akcja & "Result").Value
        End Using
    End Function

    ''' <summary>
    ''' Dane podstawowe podmiotów o podanych numerach (do 20 NIP-ów naraz). Nazwa jest dzielona na
    ''' Nazwa1..Nazwa3 po 50 znaków; NIP-y nieznalezione nie dają pozycji. Błąd usługi trafia do
    ''' okna statusu, a wynik zawiera to, co pobrano.
    ''' </summary>
    Public Function JK_GUS_PobierzDaneWielePodstawowe(ByVal _Numery As String(), ByVal _Wg As ParWyszukiwaniaWiele, ByVal _Forma As Form) As List(Of Podmiot)
        Dim _Lista As New List(Of Podmiot)
        Try
            _Forma.Cursor = Cursors.WaitCursor
            Dim _Sid As String = Wywolaj("Zaloguj", "<ns:pKluczUzytkownika>" & System.Security.SecurityElement.Escape(ConfigurationManager.AppSettings("GUS_Klucz")) & "</ns:pKluczUzytkownika>", "")
            Dim _Wynik As String = Wywolaj("DaneSzukajPodmioty", "<ns:pParametryWyszukiwania><dat:Nipy>" & System.Security.SecurityElement.Escape(String.Join(",", _Numery)) & "</dat:Nipy></ns:pParametryWyszukiwania>", _Sid)

            If _Wynik.Trim <> "" Then
                For Each _Dane As XElement In XDocument.Parse(_Wynik).Root.Elements("dane").Where(Function(d) d.Element("Nip") IsNot Nothing)
                    Dim _Nazwa As String = _Dane.Element("Nazwa")?.Value & ""
                    Dim _Podmiot As New Podmiot With {
                        .Nip = _Dane.Element("Nip")?.Value & "",
                        .Nazwa1 = Mid(_Nazwa, 1, 50), .Nazwa2 = Mid(_Nazwa, 51, 50), .Nazwa3 = Mid(_Nazwa, 101, 50)}
                    _Podmiot.Adres.Miasto = _Dane.Element("Miejscowosc")?.Value & ""
                    _Podmiot.Adres.KodPocztowy = _Dane.Element("KodPocztowy")?.Value & ""
                    _Podmiot.Adres.Ulica = _Dane.Element("Ulica")?.Value & ""
                    _Podmiot.Adres.NrDomu = _Dane.Element("NrNieruchomosci")?.Value & ""
                    _Podmiot.Adres.NrLokalu = _Dane.Element("NrLokalu")?.Value & ""
                    _Lista.Add(_Podmiot)
                Next
            End If
        Catch ex As Exception
            Form_Status_Dodaj_Opis("#CBłąd pobierania danych z GUS: " & ex.Message, False, "")
        Finally
            _Forma.Cursor = Cursors.Default
        End Try
        Return _Lista
    End Function

End Module
