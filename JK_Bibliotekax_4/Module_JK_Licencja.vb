''' <summary>
''' Połączenie z bazą danych i licencja programu.
''' </summary>
Public Module Module_JK_Licencja

    ''' <summary>
    ''' True - Ustal_Connection pyta serwer licencji przy każdym starcie.
    ''' </summary>
    Public _Wymus_Pobranie_Licencji As Boolean = False

    ''' <summary>
    ''' Otwiera połączenie z App.config (connectionStrings "JK_Polaczenie" i jego providerName) i ustawia
    ''' _Forma.Tag: True, albo False po czerwonym komunikacie, gdy połączenia nie ma. Potem, przy
    ''' _Wymus_Pobranie_Licencji, pyta serwer licencji o licencję dla parametru "NIP" i modułów;
    ''' wszystko poza przyznaną licencją zostawia tryb demo.
    ''' </summary>
    Public Sub Ustal_Connection(ByVal _Forma As Form, ByVal _Moduly As String, ByVal _Pokaz_Komunikaty As Boolean)
        Try
            Dim _Ustawienia As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("JK_Polaczenie")
            _Fabryka = DbProviderFactories.GetFactory(_Ustawienia.ProviderName)
            _Polaczenie = _Fabryka.CreateConnection()
            _Polaczenie.ConnectionString = _Ustawienia.ConnectionString
            _Polaczenie.Open()
            _Forma.Tag = True
        Catch ex As Exception
            _Forma.Tag = False
            JK_Komunikat(_Tlo.Czerwony_0, _Ikona.Błąd_0, "Błąd", "Brak połączenia z bazą danych!||" & ex.Message,
                         "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak)
            Return
        End Try

        If _Wymus_Pobranie_Licencji Then
            _Czy_Wersja_Demo = Not Pobierz_Licencje(_Moduly)
            If _Czy_Wersja_Demo Then
                Form_Status_Dodaj_Opis("#CBrak licencji - program działa w wersji DEMO.", False, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wysyła NIP, moduły, nazwę i wersję programu na adres "Licencja_Adres" z App.config. Licencja
    ''' jest przyznana tylko, gdy serwer odpowie "LICENCJA_PRZYZNANA"; błąd połączenia to brak licencji.
    ''' </summary>
    Private Function Pobierz_Licencje(ByVal _Moduly As String) As Boolean
        Try
            Dim _Program As System.Reflection.AssemblyName = System.Reflection.Assembly.GetEntryAssembly().GetName()
            Using _Klient As New WebClient
                _Klient.Encoding = System.Text.Encoding.UTF8
                Dim _Dane As New Specialized.NameValueCollection From {
                    {"NIP", Rejestr_Odczytaj("NIP", False)}, {"Moduly", _Moduly},
                    {"Program", _Program.Name}, {"Wersja", _Program.Version.ToString}}
                Dim _Odpowiedz As Byte() = _Klient.UploadValues(ConfigurationManager.AppSettings("Licencja_Adres"), _Dane)
                Return System.Text.Encoding.UTF8.GetString(_Odpowiedz).Trim = "LICENCJA_PRZYZNANA"
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
