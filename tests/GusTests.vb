''' <summary>
''' Dane kontrahentów z rejestru GUS (serwer zastępczy) i tryb demo przy odmowie licencji.
''' </summary>
Public Class GusTests

    <Fact>
    Public Sub Wczytanie_z_GUS_zastepuje_dane_znanych_NIP_ow_a_inne_zostawia()
        NaWatkuOkien(Sub()
                         Dim _Forma As Form1 = Otworz_Form1()
                         Wczytaj(_Forma, _Forma.RB_Tak_Nie_Data, #1/1/2024#, #1/31/2024#)

                         ' Both loaded rows for this acronym are expected, and every one of them
                         ' must be overwritten with registry data.
                         Dim _Alfa As DataRow() = Wczytane_Wiersze().Select("Akronim = 'ALFA'")
                         Assert.Equal(2, _Alfa.Length)
                         For Each _Wiersz In _Alfa
                             ' The registry name is cut into Nazwa1 at exactly 50 characters, even
                             ' mid-word, and the remaining 49 characters go to Nazwa2.
                             Assert.Equal("PRZEDSIĘBIORSTWO HANDLOWO-USŁUGOWE ALFA SPÓŁKA Z O", _Wiersz("Nazwa1"))
                             Assert.Equal("GRANICZONĄ ODPOWIEDZIALNOŚCIĄ ODDZIAŁ W WARSZAWIE", _Wiersz("Nazwa2"))
                             Assert.Equal({"ul. Marszałkowska", "00-950", "Warszawa", "PL"}, {_Wiersz("Ulica"), _Wiersz("KodP"), _Wiersz("Miasto"), _Wiersz("Kraj")})
                         Next
                         ' BETA ma NIP z myślnikami, którego rejestr nie zwraca w tej postaci
                         Assert.Equal("Beta", Wczytane_Wiersze().Select("Akronim = 'BETA'")(0)("Nazwa1"))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Klient_GUS_zwraca_podmioty_znalezionych_NIP_ow()
        NaWatkuOkien(Sub()
                         ' Three NIPs are queried, and the middle one has no registry entry.
                         Dim _Lista As List(Of Podmiot) = JK_GUS_PobierzDaneWielePodstawowe({"5261040828", "9512345675", "7251801126"}, ParWyszukiwaniaWiele.WgNumeruNIP, New Form)

                         ' Unfound NIPs are dropped from the list rather than returned empty, and
                         ' the found ones keep their request order.
                         Assert.Equal({"5261040828", "7251801126"}, _Lista.Select(Function(p) p.Nip))
                         ' Unused name parts come back as empty strings, not Nothing, so they can
                         ' be compared directly.
                         Assert.Equal({"BETA SPÓŁKA AKCYJNA", "", ""}, {_Lista(1).Nazwa1, _Lista(1).Nazwa2, _Lista(1).Nazwa3})
                         ' House and flat numbers are separate string fields of the address.
                         Assert.Equal({"10", "5", "Warszawa"}, {_Lista(0).Adres.NrDomu, _Lista(0).Adres.NrLokalu, _Lista(0).Adres.Miasto})
                     End Sub)
    End Sub

    <Fact>
    Public Sub Odmowa_licencji_daje_tryb_demo_TOP_5()
        NaWatkuOkien(Sub()
                         Dim _Forma As Form1 = Otworz_Form1("Czy kontrolować poprawność struktury NIP <Tak/Nie>", "Nie")
                         ' The demo flag is already set while the form is opening, before any data
                         ' is loaded.
                         Assert.True(_Czy_Wersja_Demo)
                         Assert.Contains("Brak licencji - program działa w wersji DEMO.", Tekst_Okna_Statusu())

                         Dim _Komunikat As String = Wczytaj(_Forma, _Forma.RB_Tak_Nie_Data, #1/1/2024#, #12/31/2024#).Single
                         ' A load over the whole year is cut to five rows in demo mode.
                         Assert.Equal(5, Wczytane_Wiersze().Rows.Count)
                         ' The expected text has two spaces before the 5 and a trailing space, so
                         ' it must be matched exactly.
                         Assert.EndsWith("||Wersja DEMO - tylko TOP  5 ", _Komunikat)

                         Kliknij(_Forma.Button_Zapisz)
                         ' When saving, the status window repeats the five-document demo limit.
                         Assert.Contains("Liczba dokumentów do przeniesienia: 5 - wersja DEMO przenosi max 5 dokumentów.", Tekst_Okna_Statusu())
                     End Sub)
    End Sub

End Class
