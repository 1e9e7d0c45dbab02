''' <summary>
''' Wczytywanie dokumentów przez Form1 (przycisk "Wczytaj dane") z zastępczej bazy demonstracyjnej.
''' Styczeń 2024: FS-101 (ALFA), FS-102 (BETA, dwie pozycje), FZ-201 (GAMMA, zły NIP), FZ-203 (ALFA).
''' </summary>
Public Class WczytywanieTests

    ''' <summary>
    ''' Every test in this class loads the same period.
    ''' </summary>
    Private ReadOnly _Od As Date = #1/1/2024#
    Private ReadOnly _Do As Date = #1/31/2024#

    <Fact>
    Public Sub Cztery_filtry_wedlug_zapisow_wyslanych_dokumentow()
        NaWatkuOkien(Sub()
                         Dim _Forma As Form1 = Otworz_Form1()
                         ' Marking document 101 as sent once makes it fall into the "sent" filters
                         ' and out of the "unsent" one.
                         Tabela_Insert("JK_XL_VATdoPliku", "JK_XL_VATdoPliku_TraNagID, JK_XL_VATdoPliku_ILE", "101, 1", "JK_XL_VATdoPliku_ID", "JK_XL_VATdoPliku_ID", False, 0)

                         ' Sent documents only: just the one recorded above, and the save button
                         ' becomes available.
                         Dim _Komunikaty As List(Of String) = Wczytaj(_Forma, _Forma.RB_Tak_Data, _Od, _Do)
                         Assert.Equal({"FS-101/01/24"}, Dokumenty_W_Siatce(_Forma))
                         Assert.Contains("Wczytano rekordów: 1", _Komunikaty.Single)
                         Assert.True(_Forma.Button_Zapisz.Enabled)

                         ' FZ-201 is missing here although unsent, because the default NIP check
                         ' removes it.
                         Wczytaj(_Forma, _Forma.RB_Nie_Data, _Od, _Do)
                         Assert.Equal({"FS-102/01/24", "FZ-203/01/24"}, Dokumenty_W_Siatce(_Forma))

                         ' Sent and unsent together: the union of the two previous results.
                         Wczytaj(_Forma, _Forma.RB_Tak_Nie_Data, _Od, _Do)
                         Assert.Equal({"FS-101/01/24", "FS-102/01/24", "FZ-203/01/24"}, Dokumenty_W_Siatce(_Forma))

                         ' bez okresu: pięć pierwszych wierszy (demo) niewysłanych z całej bazy
                         Wczytaj(_Forma, _Forma.RB_Nie, _Od, _Do)
                         ' With no period, the dates are ignored and documents from outside the
                         ' set range appear.
                         Assert.Equal({"FS-102/01/24", "FS-103/02/24/A", "FS-104/02/24"}, Dokumenty_W_Siatce(_Forma))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Obsluga_kont_czyta_widok_z_kontami_i_filtruje_Warunkiem_dla_Kont()
        NaWatkuOkien(Sub()
                         ' The settings come as name/value pairs: account handling is turned on
                         ' and the account condition is set to 701.
                         Dim _Forma As Form1 = Otworz_Form1("Czy jest obsługa kont po stronie XL-a <Tak/Nie>", "Tak", "Warunek dla Kont", "701")
                         Wczytaj(_Forma, _Forma.RB_Tak_Nie_Data, _Od, _Do)

                         Assert.True(_Forma.DGV.Columns("DGV_Konto").Visible)
                         Assert.Equal({"FS-102/01/24", "FZ-203/01/24"}, Dokumenty_W_Siatce(_Forma))
                         ' Only rows whose account matches the condition remain, and each one
                         ' shows its own account in the now-visible column.
                         Assert.Equal({"701-01", "701-02"}, _Forma.DGV.Rows.Cast(Of DataGridViewRow).Select(Function(w) w.Cells("DGV_Konto").Value.ToString))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Kontrola_NIP_pomija_dokument_ze_zlym_NIP_em()
        NaWatkuOkien(Sub()
                         Dim _Forma As Form1 = Otworz_Form1()
                         Dim _Komunikat As String = Wczytaj(_Forma, _Forma.RB_Tak_Nie_Data, _Od, _Do).Single

                         Assert.DoesNotContain("FZ-201/01/24", Dokumenty_W_Siatce(_Forma))
                         ' NIP errors turn the summary box Yellow instead of PaleGreen.
                         Assert.StartsWith("Yellow: ||Były błedy w NIP-ach", _Komunikat)
                         Assert.Contains("Błędny numer NIP: 1234567890 , dokument: FZ-201/01/24 NIE zostanie wyeksportowany!", Tekst_Okna_Statusu())

                         ' Reopening resets every parameter to its default and then switches only
                         ' the NIP check off, so the same document loads.
                         _Forma = Otworz_Form1("Czy kontrolować poprawność struktury NIP <Tak/Nie>", "Nie")
                         Assert.StartsWith("PaleGreen: ", Wczytaj(_Forma, _Forma.RB_Tak_Nie_Data, _Od, _Do).Single)
                         Assert.Contains("FZ-201/01/24", Dokumenty_W_Siatce(_Forma))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Pusty_lub_bledny_Warunek_dla_TrN_GIDTyp_daje_czerwony_komunikat()
        NaWatkuOkien(Sub()
                         Dim _Forma As Form1 = Otworz_Form1("Warunek dla TrN_GIDTyp", "")
                         ' An empty condition produces a Salmon box naming the faulty parameter,
                         ' and saving stays disabled.
                         Assert.Equal("Salmon: ||Prawdopodobnie błędnie określono parametry w konfiguracji!||Warunek dla TrN_GIDTyp", Wczytaj(_Forma, _Forma.RB_Nie, _Od, _Do).Single)
                         Assert.False(_Forma.Button_Zapisz.Enabled)

                         _Forma = Otworz_Form1("Warunek dla TrN_GIDTyp", "2033,x")
                         Dim _Komunikat As String = Wczytaj(_Forma, _Forma.RB_Nie, _Od, _Do).Single
                         Assert.StartsWith("Salmon: ", _Komunikat)
                         ' A malformed value ends with the same configuration warning, preceded by
                         ' further text that is not fixed here.
                         Assert.EndsWith("|||Prawdopodobnie błędnie określono parametry w konfiguracji!", _Komunikat)
                     End Sub)
    End Sub

End Class
