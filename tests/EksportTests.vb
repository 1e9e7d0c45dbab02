''' <summary>
''' Eksport przez Form1 (przycisk "Rozpocznij eksport"): plik XML i zapisy w JK_XL_VATdoPliku.
''' Luty 2024: FS-103/A (DELTA, EUR, NP, wewnątrzwspólnotowa, JPK WDT i w TraJPK GTU_05), FS-104 (OMEGA bez NIP-u, 23%, JPK FP), FZ-202 (SIGMA, zakup, ZW, bez JPK w nagłówku, w TraJPK MPP).
''' </summary>
Public Class EksportTests

    ''' <summary>
    ''' Each stored export record becomes "document id:count" text, so one assertion can compare the
    ''' whole table. The count is 1 after a first export and 2 after the same documents are exported
    ''' again.
    ''' </summary>
    Private Function Zapisy() As String()
        Return Tabela_Select("JK_XL_VATdoPliku_TraNagID, JK_XL_VATdoPliku_ILE", "JK_XL_VATdoPliku", "", "JK_XL_VATdoPliku_TraNagID", False, 0).
            Rows.Cast(Of DataRow).Select(Function(w) w(0).ToString & ":" & w(1).ToString).ToArray
    End Function

    <Fact>
    Public Sub Eksport_zapisuje_plik_XML_i_notuje_dokumenty()
        NaWatkuOkien(Sub()
                         ' Data wpływu jako kolumna wiersza (domyślna nie jest kolumną); DataKur domyślnie BRAK.
                         Dim _Forma As Form1 = Otworz_Form1("Data_wpływu", "TrN_Data3")
                         ' Only unsent documents of the period are loaded. Success shows as a
                         ' single PaleGreen message box, and the leading "||" comes from the
                         ' message's line breaks being replaced by "|".
                         Assert.StartsWith("PaleGreen: ||Wczytano rekordów: 3", Wczytaj(_Forma, _Forma.RB_Nie_Data, #2/1/2024#, #2/29/2024#).Single)
                         ' An export that goes through cleanly opens no message box, so Kliknij
                         ' collects nothing.
                         Assert.Empty(Kliknij(_Forma.Button_Zapisz))

                         ' Otworz_Form1 empties the directory beforehand, so Single fails if the
                         ' export wrote no file or more than one.
                         Dim _Plik As String = IO.Directory.GetFiles(Katalog).Single
                         ' The name marks new documents with "Nowe" and gives the period as
                         ' yyyymmdd bounds, followed by a generation stamp that the test cannot
                         ' predict.
                         Assert.StartsWith("JK_XL_VATdoPliku_Nowe_za_okres_20240201_do_20240229_Data_generowania_", IO.Path.GetFileName(_Plik))
                         Dim _Xml As String = IO.File.ReadAllText(_Plik)
                         Assert.StartsWith("<?xml version=""1.0""?>" & vbCrLf & "<Dokumenty Wersja_pliku=", _Xml)
                         Assert.EndsWith("</Pozycje>" & vbCrLf & "</Dokument>" & vbCrLf & "</Dokumenty>", _Xml)
                         ' Splitting on the opening tag and subtracting one counts how often it
                         ' occurs: one per exported document, three here.
                         Assert.Equal(3, _Xml.Split({"<Dokument>"}, StringSplitOptions.None).Length - 1)
                         ' These fragments are matched as raw text because some of them depend on
                         ' the exact CRLF between neighbouring elements, which XML parsing would
                         ' hide.
                         For Each _Element In {"<NrDokumentu><![CDATA[FS-103/02/24/A]]></NrDokumentu>", "<Rejestr>Sprzedaż</Rejestr>", "<Rejestr>Zakup</Rejestr>",
                                               "<Stawka>0</Stawka>" & vbCrLf & "<Flaga>4</Flaga>", "<Stawka>0</Stawka>" & vbCrLf & "<Flaga>1</Flaga>", "<Stawka>23</Stawka>",
                                               "<Export>0</Export>", "<JPK_kod><![CDATA[FP]]></JPK_kod>", "<Finalny>1</Finalny>", "<RodzajZakupu>4</RodzajZakupu>",
                                               "<Waluta>EUR</Waluta>" & vbCrLf & "<WalutaDoVAT>EUR</WalutaDoVAT>" & vbCrLf & "<TypKursuWaluty>",
                                               "<KursL>4"}
                             Assert.Contains(_Element, _Xml)
                         Next
                         ' Only one document carries a currency block: the foreign-currency one.
                         Assert.Equal(1, _Xml.Split({"<Waluta>"}, StringSplitOptions.None).Length - 1)
                         Dim _Dokumenty As XElement() = XDocument.Load(_Plik).Root.Elements("Dokument").ToArray
                         Dim _FS103 As XElement = _Dokumenty.Single(Function(d) d.Element("NrDokumentu").Value = "FS-103/02/24/A")
                         Assert.Equal("GTU_05", _FS103.Element("JPK_kod").Value)
                         ' The intra-community sale gets Export 3, while at least one other
                         ' document has 0.
                         Assert.Equal("3", _FS103.Element("Export").Value)
                         Assert.Equal("<-->", _FS103.Element("TypKursuWaluty").Value)
                         ' With the rate date parameter left at its default, the rate date copies
                         ' the issue date.
                         Assert.Equal(_FS103.Element("DataWys").Value, _FS103.Descendants("DataKur").Single.Value)
                         Assert.Equal("MPP", _Dokumenty.Single(Function(d) d.Element("NrDokumentu").Value.StartsWith("FZ-202")).Element("JPK_kod").Value)
                         Assert.EndsWith("Koniec eksportu." & vbCrLf, Tekst_Okna_Statusu())
                         Assert.Equal({"103:1", "104:1", "202:1"}, Zapisy())

                         ' Once they are recorded as sent, the same period under the unsent filter
                         ' leaves the grid empty.
                         Wczytaj(_Forma, _Forma.RB_Nie_Data, #2/1/2024#, #2/29/2024#)
                         Assert.Empty(Dokumenty_W_Siatce(_Forma))

                         ' Loading the sent documents and exporting them again raises each count
                         ' to 2 and names the file "Stare" instead of "Nowe".
                         Wczytaj(_Forma, _Forma.RB_Tak_Data, #2/1/2024#, #2/29/2024#)
                         Kliknij(_Forma.Button_Zapisz)
                         Assert.Equal({"103:2", "104:2", "202:2"}, Zapisy())
                         Assert.Contains(IO.Directory.GetFiles(Katalog), Function(p) IO.Path.GetFileName(p).StartsWith("JK_XL_VATdoPliku_Stare_za_okres_20240201_do_20240229_"))
                         ' The save button is disabled once an export has run.
                         Assert.False(_Forma.Button_Zapisz.Enabled)

                         ' Styczeń na parametrach domyślnych: Data_wpływu nie jest kolumną, więc nagłówek FZ-203 (zakup) się
                         ' nie składa; plik zostaje poprawny, a FZ-203 nie jest zapisany jako wysłany. FS-102 ma dwie pozycje
                         ' towarowe i jeden wiersz VAT, więc jedną Pozycję.
                         _Forma = Otworz_Form1()
                         Wczytaj(_Forma, _Forma.RB_Nie_Data, #1/1/2024#, #1/31/2024#)
                         Kliknij(_Forma.Button_Zapisz)
                         ' A header that fails to build is reported in the status window, but the
                         ' other documents are still exported and recorded.
                         Assert.Contains("Błąd generowania zapisu VAT!", Tekst_Okna_Statusu())
                         Assert.Equal({"101:1", "102:1"}, Zapisy())
                         ' The file still parses as XML even though one document failed.
                         _Dokumenty = XDocument.Load(IO.Directory.GetFiles(Katalog).Single).Root.Elements("Dokument").ToArray
                         Assert.Single(_Dokumenty.Single(Function(d) d.Element("NrDokumentu").Value = "FS-102/01/24").Descendants("Pozycja"))
                     End Sub)
    End Sub

End Class
