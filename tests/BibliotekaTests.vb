''' <summary>
''' Reguły biblioteki JK_Bibliotekax_4, na których stoją zadania programu.
''' </summary>
Public Class BibliotekaTests

    ''' <summary>
    ''' Weights 6 5 7 2 3 4 5 6 7 applied to 526104082 give 30+10+42+2+0+16+0+48+14 = 162. Since 162
    ''' mod 11 = 8, 5261040828 is valid and 5261040829 is not. Hyphens are ignored, and nine digits
    ''' fail the length check.
    ''' </summary>
    <Theory>
    <InlineData("5261040828", True)>
    <InlineData("725-180-11-26", True)>
    <InlineData("5261040829", False)>
    <InlineData("526104082", False)>
    Public Sub NIP_cyfra_kontrolna_myslniki_i_dlugosc(ByVal _Nip As String, ByVal _Poprawny As Boolean)
        Assert.Equal(_Poprawny, JK_NIP.JK_Sprawdz_NIP(_Nip))
    End Sub

    <Fact>
    Public Sub Rejestr_Odczytaj_zapisana_potem_domyslna_potem_pusta()
        ' A random name ensures nothing is stored yet, so the first read must fall back to the
        ' default registered by AddNew.
        Dim _Nazwa As String = "Test_" & Guid.NewGuid().ToString("N")
        MyApp_Par_Dodatkowe.AddNew(_Nazwa, "domyślna", "Testy", Nothing)
        Assert.Equal("domyślna", Rejestr_Odczytaj(_Nazwa, False))

        Rejestr_Zapisz(_Nazwa, "zapisana", False)
        Assert.Equal("zapisana", Rejestr_Odczytaj(_Nazwa, False))
        ' A name that is neither saved nor registered gives "", not Nothing.
        Assert.Equal("", Rejestr_Odczytaj(_Nazwa & "_nieznany", False))
    End Sub

    <Fact>
    Public Sub Okno_parametrow_zapisuje_wartosc_ktora_czyta_Odczytaj_Parametry_Kolumn()
        NaWatkuOkien(Sub()
                         Dim _Forma As Form1 = Otworz_Form1()
                         Dim _Przed As String = ""
                         Dim _Ostatni_Widoczny As Boolean = False
                         ' PerformClick on TSMI_Parametry blocks while the modal dialog is open.
                         ' The timer ticks inside the dialog's message loop, stops itself, edits
                         ' the fields and clicks Zapisz, which closes the dialog so the asserts
                         ' can run.
                         Dim _Zegar As New System.Windows.Forms.Timer With {.Interval = 50}
                         AddHandler _Zegar.Tick, Sub()
                                                     For Each _Okno In Application.OpenForms.OfType(Of Form_Parametry).ToList
                                                         _Zegar.Stop()
                                                         ' Controls.Find with searchAllChildren True works
                                                         ' because Form_Parametry names each field after its
                                                         ' parameter.
                                                         Dim _Wybor As ComboBox = _Okno.Controls.Find("Czy jest obsługa kont po stronie XL-a <Tak/Nie>", True)(0)
                                                         _Przed = _Wybor.Text
                                                         _Wybor.SelectedItem = "Tak"
                                                         _Okno.Controls.Find("Waluta", True)(0).Text = "TrN_Waluta.Kod"
                                                         Dim _Ostatni As Control = _Okno.Controls.Find("DataKur", True)(0)
                                                         ' Scrolling to the end and checking the field's
                                                         ' bounds confirms that the last parameter ends up
                                                         ' inside its panel, the Mono layout case noted in
                                                         ' Form_Parametry.
                                                         CType(_Ostatni.Parent, ScrollableControl).AutoScrollPosition = New Point(0, 100000)
                                                         _Ostatni_Widoczny = _Ostatni.Top >= 0 And _Ostatni.Bottom <= _Ostatni.Parent.Height
                                                         _Okno.B_Zapisz.PerformClick()
                                                     Next
                                                 End Sub
                         _Zegar.Start()
                         _Forma.TSMI_Parametry.PerformClick()

                         Assert.Equal("Nie", _Przed)
                         Assert.True(_Ostatni_Widoczny)
                         ' The typed "TrN_Waluta.Kod" is expected back as "TrN_Waluta#Kod", so
                         ' reading the column parameters must turn the dot into "#".
                         Assert.Equal("TrN_Waluta#Kod", Waluta_Po_Odczytaniu_Parametrow())
                         Assert.Equal("Tak", Rejestr_Odczytaj("Czy jest obsługa kont po stronie XL-a <Tak/Nie>", False))
                     End Sub)
    End Sub

    ' Osobna metoda: Module_KNT czyta rejestr przy pierwszym użyciu, które musi przyjść po Form1.New.
    Private Function Waluta_Po_Odczytaniu_Parametrow() As String
        Assert.True(Odczytaj_Parametry_Kolumn())
        Return __Waluta
    End Function

    <Fact>
    Public Sub Tabela_Insert_zwraca_nowy_identyfikator()
        NaWatkuOkien(Sub()
                         Otworz_Form1()
                         ' Two inserts in a row must give consecutive identifiers. Selecting by
                         ' the second identifier must return TraNagID 102, proving Tabela_Insert
                         ' returned the newest row via "top 1 … desc".
                         Dim _Pierwszy As Integer = Tabela_Insert("JK_XL_VATdoPliku", "JK_XL_VATdoPliku_TraNagID, JK_XL_VATdoPliku_ILE", "101, 1", "JK_XL_VATdoPliku_ID", "JK_XL_VATdoPliku_ID", False, 0)
                         Dim _Drugi As Integer = Tabela_Insert("JK_XL_VATdoPliku", "JK_XL_VATdoPliku_TraNagID, JK_XL_VATdoPliku_ILE", "102, 1", "JK_XL_VATdoPliku_ID", "JK_XL_VATdoPliku_ID", False, 0)

                         Assert.Equal(_Pierwszy + 1, _Drugi)
                         Assert.Equal(102, Tabela_Select("JK_XL_VATdoPliku_TraNagID", "JK_XL_VATdoPliku", "JK_XL_VATdoPliku_ID = " & _Drugi, "", False, 0).Rows(0)(0))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Okno_statusu_pokazuje_wiersze_a_C_na_czerwono()
        NaWatkuOkien(Sub()
                         ' Both calls write to the one module window: Single() below fails if a
                         ' second Form_Status were opened. The "#C" marker is stripped and becomes
                         ' the last message.
                         Form_Status_Dodaj_Opis("zwykły wiersz", False, "")
                         Form_Status_Dodaj_Opis("#Cbłąd", False, "")

                         Assert.Equal("błąd", Form_Status_Ostatni_Komunikat)
                         Dim _Okno As Form_Status = Application.OpenForms.OfType(Of Form_Status).Single
                         Assert.True(_Okno.Visible)
                         Assert.Equal({"zwykły wiersz", "błąd"}, _Okno.RTB_Opis.Lines.Take(2))
                         ' Selecting the four characters of "błąd" reads back the red colour that
                         ' Form_Status_Dodaj_Opis set before appending that line.
                         _Okno.RTB_Opis.Select(_Okno.RTB_Opis.Text.IndexOf("błąd"), 4)
                         Assert.Equal(Color.Red.ToArgb, _Okno.RTB_Opis.SelectionColor.ToArgb)
                     End Sub)
    End Sub

End Class
