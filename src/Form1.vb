' Loads VAT documents from the database into a grid, writes them to one XML file and keeps a table
' recording which document headers have been exported. Button_WczytajDane_Click builds a query
' from registry settings and the radio-button filters, and can drop documents whose Polish NIP
' fails a check. It also gathers JPK codes into _JPK_, can refresh contractor names and addresses
' in GUS batches, and shows one grid row per VAT row with TrE_Pozycja = 1. Generuj_Plik then walks
' the shared _DataTable, writes a Dokument per document number and records each one in
' JK_XL_VATdoPliku, so later loads with a not-exported filter leave it out. In this file
' Button_Zapisz is enabled only at the end of a load, and saving or any filter change disables it
' again, so each file comes from a fresh load.
Imports System.IO
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.JK_Struktury
Imports JK_Bibliotekax_4.JK_Gus
Imports JK_Bibliotekax_4.JK_Module1
Imports JK_Bibliotekax_4.Module_Komunikat
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.Module_Form_Status

''' <summary>
''' The window drives a load-then-save cycle: _DataTable and _JPK_ are filled by
''' Button_WczytajDane_Click and read by Generuj_Plik, so a saved file always reflects the most
''' recent load and not the current filter controls.
''' </summary>
Public Class Form1

    Public GenerujDokumenty_BLAD As Boolean = False
    Public _load As Boolean = True
    ''' <summary>
    ''' Read once in Form1_Load from the NIP-structure setting, so a change to that setting takes
    ''' effect only when the form loads again. When True, a load drops every row of a document whose
    ''' Polish or country-less NIP fails JK_NIP.JK_Sprawdz_NIP.
    ''' </summary>
    Private _Kontroluj_Strukture_NIP As Boolean = False
    ''' <summary>
    ''' Read once in Form1_Load. When True, a load sends the NIPs of rows with a PL or blank country
    ''' to GUS in batches and overwrites their names and address fields before the grid and the file
    ''' see them.
    ''' </summary>
    Private _Aktualizuj_Dane_Z_Gus As Boolean = False

    ''' <summary>
    ''' Runs once when the window is created. It shows both status strips, binds the grid columns to
    ''' _DataTable column names and reads the NIP and GUS flags. The account setting is read here
    ''' only to hide a column; the load button reads it again on every click.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '
        SS_Dolny.Visible = True
        SS_Gorny.Visible = True

        TSL_Status.TextAlign = ContentAlignment.MiddleLeft
        TSL_Status.DisplayStyle = ToolStripItemDisplayStyle.Text
        TSL_Status.Font = New Font("Arial", 8.0)

        _Czy_Wersja_Demo = _Czy_Wersja_Demo
        Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)

        _load = False

        TSL_Status.Visible = True
        TSL_Status.Text = ""

        ' The grid binds columns by name. Because the load sets AutoGenerateColumns to False, only
        ' these bound columns appear, and each name must exist in the table the load builds.
        DGV.Columns("DGV_Akronim").DataPropertyName = "Akronim"
        DGV.Columns("DGV_NIP").DataPropertyName = "Nip"
        DGV.Columns("DGV_Dokument").DataPropertyName = "Dokument"
        ' Netto and VAT bind to the column named in the NettoSys and VATSys settings, with every
        ' '.' in that text turned into '#'. The setting text must therefore match a result column
        ' name written in that form.
        DGV.Columns("DGV_Netto").DataPropertyName = Rejestr_Odczytaj("NettoSys", False).ToString.Replace(".", "#")
        DGV.Columns("DGV_VAT").DataPropertyName = Rejestr_Odczytaj("VATSys", False).ToString.Replace(".", "#")
        DGV.Columns("DGV_Konto").DataPropertyName = "Konto"
        DGV.Columns("DGV_DATA").DataPropertyName = "DataDok"

        ' Konto is shown only when the account setting reads Tak, in any letter case and with
        ' spaces around it. The same setting chooses the view and the account filter in
        ' Button_WczytajDane_Click.
        If Not Rejestr_Odczytaj("Czy jest obsługa kont po stronie XL-a <Tak/Nie>", False).ToString.ToUpper.Trim = "TAK" Then
            DGV.Columns("DGV_Konto").Visible = False
        End If

        _Kontroluj_Strukture_NIP = Rejestr_Odczytaj("Czy kontrolować poprawność struktury NIP <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK"

        _Aktualizuj_Dane_Z_Gus = Rejestr_Odczytaj("Czy aktualizować dane kontrahentów na podstawie GUS <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK"

    End Sub


    ''' <summary>
    ''' Writes _DataTable to one XML file: a Dokument per TrN_GIDNumer with its header elements, and
    ''' a Pozycja per row with TrE_Pozycja = 1. It relies on _DataTable and _JPK_ from the last
    ''' Button_WczytajDane_Click.
    ''' </summary>
    Public Sub Generuj_Plik()


        ' When the last load left no rows, nothing is written at all and no file is created.
        If _DataTable.Rows.Count > 0 Then

            ' The count is of joined rows, one per VAT row and document element, so it can be
            ' larger than the number of Dokument elements written.
            Form_Status_Dodaj_Opis(IIf(_Czy_Wersja_Demo, "#C", "") & "Liczba dokumentów do przeniesienia: " & _DataTable.Rows.Count & IIf(_Czy_Wersja_Demo, " - wersja DEMO przenosi max 5 dokumentów.", ""), False, "")

            ' Dok holds the TrN_GIDNumer of the document now being written. Its start value of 0
            ' means no document is open yet, so the first row opens a Dokument without closing
            ' one.
            Dim Dok As Integer
            Dok = 0

            ' Dok_Blad remembers the last document whose export record was taken back. The Catch
            ' compares it with Dok to run the undo for that document only once.
            Dim Dok_Blad As Integer
            Dok_Blad = 0

            Dim _Kod_JPK As String
            _Kod_JPK = ""

            ' The path is the Katalog setting passed through JK_LastChar with '\', followed by
            ' JK_XL_VATdoPliku_. With RB_Nie the next part is Nowe; with RB_Nie_Data it is
            ' Nowe_za_okres_<from>_do_<to>; both other options give Stare_za_okres_<from>_do_<to>.
            ' Then comes _Data_generowania_ with the time as yyyyMMdd_HHmmss, and .xml. The True
            ' argument opens the file for appending. This StreamWriter constructor writes UTF-8,
            ' which fits a declaration that has no encoding attribute.
            Dim Myfile As TextWriter = New StreamWriter((JK_LastChar(Rejestr_Odczytaj("Katalog plików na dysku", False).ToString.Trim, "\") & "JK_XL_VATdoPliku_" _
                                                          & IIf(RB_Nie.Checked, "Nowe", IIf(RB_Nie_Data.Checked, "Nowe_za_okres_" & Format(DTP_Od.Value, "yyyyMMdd") & "_do_" & Format(DTP_Do.Value, "yyyyMMdd"), "Stare_za_okres_" & Format(DTP_Od.Value, "yyyyMMdd") & "_do_" & Format(DTP_Do.Value, "yyyyMMdd"))) _
                                                          & "_Data_generowania_" & Format(Now, "yyyyMMdd_HHmmss") & ".xml"), True)

            Dim ss As String

            ' The root element carries the assembly version from My.Application.Info and a fixed
            ' application name.
            ss = "<?xml version=""1.0""?>"

            ss += "" _
            & vbCrLf _
            & "<Dokumenty" _
            & " Wersja_pliku=""" & My.Application.Info.Version.ToString & """" _
            & " Aplikacja=""" & "JK_XL_VATdoPliku" & """" _
            & ">"

            '----------
            Myfile.Write(ss)
            ' Each piece is flushed as soon as it is written, so everything produced so far is on
            ' disk while the loop keeps running.
            Myfile.Flush()
            '---------
            ss = ""

            ' Rows must come grouped by document. A new Dokument opens whenever TrN_GIDNumer
            ' differs from the previous row's value, so two rows of one document separated by
            ' another document would produce two Dokument elements with the same number.
            For Each wiersz As DataRow In _DataTable.Rows
                ' Errors are caught per row, so one bad row does not end the export of the rows
                ' after it.
                Try
                    ' DoEvents lets the status strip repaint during a long export. It also
                    ' processes other pending window messages, so other handlers can run while
                    ' this loop is active.
                    My.Application.DoEvents()

                    If Dok <> wiersz("TrN_GIDNumer") Then

                        ss = ""

                        ' For every document after the first, the previous document's Pozycje and
                        ' Dokument are closed before the new Dokument opens.
                        If Dok <> 0 Then
                            ss += vbCrLf & "</Pozycje>"
                            ss += vbCrLf & "</Dokument>"

                            ss += vbCrLf & "<Dokument>"
                        Else
                            ss += vbCrLf & "<Dokument>"
                        End If

                        Dok = wiersz("TrN_GIDNumer")

                        Form_Status_Dodaj_Opis("Generuję zapisy vat dla: " & wiersz("Akronim") & " Nr dokumentu: " & wiersz.Item("Dokument"), False, "")
                        TSL_Status.Text = "Generuję zapisy vat dla: " & wiersz("Akronim") & vbCrLf & " Nr dokumentu: " & wiersz.Item("Dokument")

                        ' The export record of a document exported earlier is counted up. When the
                        ' update reports 0, the document is new and a record with count 1 is
                        ' inserted. The last status message is stored as its description, with
                        ' apostrophes doubled for the N'...' literal. This record is what the
                        ' not-exported filters of the load test against.
                        If Tabela_WykonajPolecenie("update JK_XL_VATdoPliku set JK_XL_VATdoPliku_ILE = JK_XL_VATdoPliku_ILE +1, JK_XL_VATdoPliku_OPIS = N'" & Replace(Form_Status_Ostatni_Komunikat, "'", "''") & "'" & " where JK_XL_VATdoPliku_TraNagID = " & Dok, False, 0) = 0 Then

                            Dim _Wartosci As String
                            _Wartosci = Dok & ",1,getdate(),N'" & Replace(Form_Status_Ostatni_Komunikat, "'", "''") & "'"

                            Tabela_Insert("JK_XL_VATdoPliku", "JK_XL_VATdoPliku_TraNagID, JK_XL_VATdoPliku_ILE, JK_XL_VATdoPliku_DATA, JK_XL_VATdoPliku_OPIS", _
                                      _Wartosci, "JK_XL_VATdoPliku_ID", "JK_XL_VATdoPliku_ID", False, 0)
                        End If

                        ' Text values go into CDATA sections, so characters such as & or < in
                        ' document numbers and names need no escaping there.
                        ss = ss & "" _
                            & vbCrLf & "<NrDokumentu><![CDATA[" & wiersz.Item("Dokument") & "]]></NrDokumentu>"

                        ss = ss & "" _
                           & vbCrLf & "<Typ>" & wiersz.Item("TrN_VatTyp") & "</Typ>"

                        ' JPK_FA is 1 when the __JPK_FA setting reads Tak and 0 otherwise. It is
                        ' the same for every document in the file.
                        ss = ss & "" _
                          & vbCrLf & "<JPK_FA>" & IIf(__JPK_FA.Trim.ToUpper = "TAK", 1, 0) & "</JPK_FA>"

                        ' The key has the form GIDTyp^GIDNumer^GIDFirma, exactly as the load
                        ' builds it. For type 2033, number 15 and firma 1 it is 2033^15^1. A
                        ' document with no entry gets no JPK_kod element.
                        If _JPK_.ContainsKey(wiersz("TrN_GIDTyp") & "^" & wiersz("TrN_GIDNumer") & "^" & wiersz("TrN_GIDFirma")) Then

                            _JPK_.TryGetValue(wiersz("TrN_GIDTyp") & "^" & wiersz("TrN_GIDNumer") & "^" & wiersz("TrN_GIDFirma"), _Kod_JPK)

                            ss = ss & "" _
                                & vbCrLf & "<JPK_kod><![CDATA[" & _Kod_JPK & "]]></JPK_kod>"

                        End If

                        oo()

                        ' TrN_VatTyp 2 marks a sales entry and any other value is written as a
                        ' purchase. The same test later chooses the date sources, the category
                        ' setting and the deduction and purchase-kind mappings.
                        If wiersz.Item("TrN_VatTyp") = 2 Then

                            ss = ss & "" _
                            & vbCrLf & "<Rejestr>Sprzedaż</Rejestr>"

                        Else

                            ss = ss & "" _
                            & vbCrLf & "<Rejestr>Zakup</Rejestr>"

                        End If

                        ' A non-empty NIP makes the contractor a business, written with Finalny 0,
                        ' and its Akronim is the NIP itself when __dodawac_KNT_po_NIP is set. With
                        ' no NIP the contractor is written with Finalny 1 under its own Akronim.
                        Dim __Nip As String
                        __Nip = wiersz!Nip

                        Dim __Podmiot_XML As String
                        __Podmiot_XML = ""

                        If __Nip <> "" Then

                            __Podmiot_XML = __Podmiot_XML & "" _
                            & "<Akronim>" & IIf(__dodawac_KNT_po_NIP, __Nip, wiersz.Item("Akronim")) & "</Akronim>"

                            __Podmiot_XML = __Podmiot_XML & "" _
                            & "<NipE>" & __Nip & "</NipE>"

                            __Podmiot_XML = __Podmiot_XML & "" _
                            & "<Finalny>" & 0 & "</Finalny>"

                        Else

                            __Podmiot_XML = __Podmiot_XML & "" _
                            & "<Akronim>" & wiersz.Item("Akronim") & "</Akronim>"

                            __Podmiot_XML = __Podmiot_XML & "" _
                            & "<Finalny>" & 1 & "</Finalny>"

                        End If

                        ' Names and address come from the row, which Pobierz_Dane_GUS may have
                        ' overwritten during the load. Kraj is never changed by that refresh.
                        __Podmiot_XML = __Podmiot_XML & "" _
                            & "<Nazwa1><![CDATA[" & wiersz.Item("Nazwa1") & "]]></Nazwa1>"

                        __Podmiot_XML = __Podmiot_XML & "" _
                            & "<Nazwa2><![CDATA[" & wiersz.Item("Nazwa2") & "]]></Nazwa2>"

                        __Podmiot_XML = __Podmiot_XML & "" _
                            & "<Nazwa3><![CDATA[" & wiersz.Item("Nazwa3") & "]]></Nazwa3>"

                        __Podmiot_XML = __Podmiot_XML & "" _
                            & "<Adres><Ulica><![CDATA[" & wiersz.Item("Ulica") & "]]></Ulica>"

                        __Podmiot_XML = __Podmiot_XML & "" _
                           & "<KodPocztowyZKreska>" & wiersz.Item("KodP") & "</KodPocztowyZKreska>"

                        __Podmiot_XML = __Podmiot_XML & "" _
                           & "<Miasto><![CDATA[" & wiersz.Item("Miasto") & "]]></Miasto>"

                        __Podmiot_XML = __Podmiot_XML & "" _
                           & "<Kraj><![CDATA[" & wiersz.Item("Kraj") & "]]></Kraj></Adres>"

                        ss = ss & "" _
                            & vbCrLf & "<Podmiot>" & __Podmiot_XML & "</Podmiot>"

                        ss = ss & "" _
                            & vbCrLf & "<NipE>" & wiersz.Item("Nip") & "</NipE>"


                        ' The payment form and the due date are written only when Forma_Platnosci
                        ' is not BRAK, so a Termin setting on its own writes nothing. A setting
                        ' that starts with @ is a literal: @przelew writes przelew. Any other
                        ' value names the row column to read.
                        If __Forma_Platnosci.Trim.ToUpper <> "BRAK" Then

                            If Mid(__Forma_Platnosci.Trim.ToUpper, 1, 1) = "@" Then
                                ss = ss & "" _
                                & vbCrLf & "<FormaPlatnosci><![CDATA[" & Mid(__Forma_Platnosci, 2).Trim & "]]></FormaPlatnosci>"
                            Else
                                ss = ss & "" _
                                & vbCrLf & "<FormaPlatnosci><![CDATA[" & (wiersz(__Forma_Platnosci).Trim) & "]]></FormaPlatnosci>"
                            End If

                            If __Termin.Trim.ToUpper <> "BRAK" Then
                                ' The day count is added to 1800-12-28, so 0 gives 1800-12-28 and
                                ' 4 gives 1801-01-01. The Date is written in the current culture's
                                ' default text form, unlike the manual DataZap further down, which
                                ' is formatted yyyy-MM-dd.
                                ss = ss & "" _
                           & vbCrLf & "<Termin>" & DateAdd(DateInterval.Day, wiersz(__Termin), CDate("1800-12-28")) & "</Termin>"
                            End If

                        End If


                        ' For sales, DataZap and DataWys both come from Data_wystawienia and
                        ' DataOpe comes from Data_sprzedazy. Each element is skipped when its
                        ' setting is BRAK or its cell is empty.
                        If wiersz.Item("TrN_VatTyp") = 2 Then

                            If __Data_wystawienia.Trim.ToUpper <> "BRAK" Then

                                ' Concatenating with "" turns a DBNull cell into an empty string.
                                ' Null dates are therefore skipped here instead of reaching
                                ' DateAdd.
                                If wiersz(__Data_wystawienia) & "" <> "" Then
                                    ss = ss & "" _
                                        & vbCrLf & "<DataZap>" & DateAdd(DateInterval.Day, wiersz(__Data_wystawienia), CDate("1800-12-28")) & "</DataZap>"
                                End If

                            End If

                            If __Data_sprzedazy.Trim.ToUpper <> "BRAK" Then

                                If wiersz(__Data_sprzedazy) & "" <> "" Then
                                    ss = ss & "" _
                                        & vbCrLf & "<DataOpe>" & DateAdd(DateInterval.Day, wiersz(__Data_sprzedazy), CDate("1800-12-28")) & "</DataOpe>"
                                End If

                            End If

                            If __Data_wystawienia.Trim.ToUpper <> "BRAK" Then

                                If wiersz(__Data_wystawienia) & "" <> "" Then
                                    ss = ss & "" _
                                        & vbCrLf & "<DataWys>" & DateAdd(DateInterval.Day, wiersz(__Data_wystawienia), CDate("1800-12-28")) & "</DataWys>"
                                End If

                            End If


                        Else

                            ' For purchases, a checked CheckBox2 replaces the Data_wplywu column
                            ' with the date chosen in DateTimePicker1, formatted yyyy-MM-dd. That
                            ' one date is used for every purchase document in the file.
                            If CheckBox2.Checked Then
                                ss = ss & "" _
                                    & vbCrLf & "<DataZap>" & Format(DateTimePicker1.Value, "yyyy-MM-dd") & "</DataZap>"

                            Else

                                If __Data_wplywu.Trim.ToUpper <> "BRAK" Then
                                    If wiersz(__Data_wplywu) & "" <> "" Then
                                        ss = ss & "" _
                                            & vbCrLf & "<DataZap>" & DateAdd(DateInterval.Day, wiersz(__Data_wplywu), CDate("1800-12-28")) & "</DataZap>"
                                    End If

                                End If

                            End If


                            ' As for sales, DataOpe and DataWys follow, taken here from
                            ' Data_zakupu and Data_wystawienia.
                            If __Data_zakupu.Trim.ToUpper <> "BRAK" Then

                                If wiersz(__Data_zakupu) & "" <> "" Then
                                    ss = ss & "" _
                                        & vbCrLf & "<DataOpe>" & DateAdd(DateInterval.Day, wiersz(__Data_zakupu), CDate("1800-12-28")) & "</DataOpe>"
                                End If

                            End If

                            If __Data_wystawienia.Trim.ToUpper <> "BRAK" Then

                                If wiersz(__Data_wystawienia) & "" <> "" Then
                                    ss = ss & "" _
                                        & vbCrLf & "<DataWys>" & DateAdd(DateInterval.Day, wiersz(__Data_wystawienia), CDate("1800-12-28")) & "</DataWys>"
                                End If

                            End If


                        End If

                        ' The value of the Sposob_rozliczenia column is first rewritten by the
                        ' pairs in __Sposob_rozliczenia_Mapowanie and then matched against the
                        ' fixed texts below to get an Export code from 0 to 7.
                        If __Sposob_rozliczenia.Trim.ToUpper <> "BRAK" Then

                            Dim _Temp As String
                            _Temp = wiersz(__Sposob_rozliczenia).ToString.ToUpper & ""

                            ' Mapping pairs are applied in list order as plain substring
                            ' replacements on the upper-cased value, so order matters: the default
                            ' lists 10 and 12 before 1, since 1→krajowa would turn 10 into
                            ' KRAJOWA0. A value that matches no case writes no Export
                            ' element.
                            For Each el In __Sposob_rozliczenia_Mapowanie
                                _Temp = _Temp.Replace(el(0).ToString.Trim.ToUpper, el(1).ToString.Trim.ToUpper)
                            Next

                            ' Both sides are upper-cased with the current culture, so Polish
                            ' letters compare alike. Value 10 becomes DOSTAWA/NABYCIE
                            ' WEWNĄTRZWSPÓLNOTOWA and gives Export 3. Only an exact match of the
                            ' whole rewritten text counts.
                            Select Case _Temp

                                Case "krajowa".Trim.ToUpper

                                    ss = ss & "" _
                                        & vbCrLf & "<Export>0</Export>"

                                Case "eksport/import".Trim.ToUpper, "Spoza obszaru UE".Trim.ToUpper

                                    ss = ss & "" _
                                        & vbCrLf & "<Export>1</Export>"

                                Case "eksport - zwrot VAT".Trim.ToUpper

                                    ss = ss & "" _
                                        & vbCrLf & "<Export>2</Export>"

                                Case "dostawa/nabycie wewnątrzwspólnotowa".Trim.ToUpper, "Z obszaru UE".Trim.ToUpper

                                    ss = ss & "" _
                                        & vbCrLf & "<Export>3</Export>"

                                Case "dostawa/nabycie wewnątrzunijna trójstrona".Trim.ToUpper

                                    ss = ss & "" _
                                        & vbCrLf & "<Export>4</Export>"

                                Case "krajowa - podatnikiem jest nabywca".Trim.ToUpper

                                    ss = ss & "" _
                                        & vbCrLf & "<Export>5</Export>"

                                Case "dostawa poza terytorium kraju".Trim.ToUpper

                                    ss = ss & "" _
                                        & vbCrLf & "<Export>6</Export>"

                                Case "poza terytorium kraju (stawka NP)".Trim.ToUpper

                                    ss = ss & "" _
                                        & vbCrLf & "<Export>7</Export>"

                            End Select

                        End If

                        ' Currency elements appear only when the row's currency is not PLN. An
                        ' empty or null currency also counts as not PLN, and then an empty Waluta
                        ' element is written.
                        If __Waluta.Trim.ToUpper <> "BRAK" Then
                            If wiersz(__Waluta) & "" <> "PLN" Then
                                ss = ss & "" _
                                    & vbCrLf & "<Waluta>" & wiersz(__Waluta) & "" & "</Waluta>"

                                ss = ss & "" _
                                    & vbCrLf & "<WalutaDoVAT>" & wiersz(__Waluta) & "" & "</WalutaDoVAT>"


                                ' When CheckBox_Kurs_Reczny is checked, the rate type is the
                                ' escaped text &lt;--&gt;, which reads as <--> once the XML is
                                ' parsed. Otherwise it is the value selected in ComboBox_Waluta;
                                ' if SelectedValue is Nothing, ToString throws and the row goes to
                                ' the Catch.
                                ss = ss & "" _
                                    & vbCrLf & "<TypKursuWaluty>" & If(CheckBox_Kurs_Reczny.Checked, "&lt;--&gt;", ComboBox_Waluta.SelectedValue.ToString.Trim) & "</TypKursuWaluty>"
                                ss = ss & "" _
                                    & vbCrLf & "<TypKursuWalutyDoVAT>" & If(CheckBox_Kurs_Reczny.Checked, "&lt;--&gt;", ComboBox_Waluta.SelectedValue.ToString.Trim) & "</TypKursuWalutyDoVAT>"

                                ' When PLATNOSC_VAT_W_PLN names a column that holds Tak, one more
                                ' WalutaDoVAT with PLN follows the one already written.
                                If __PLATNOSC_VAT_W_PLN.Trim.ToUpper <> "BRAK" And __Waluta.Trim.ToUpper <> "BRAK" Then
                                    If wiersz(__PLATNOSC_VAT_W_PLN).ToString.ToUpper & "" = "TAK" And wiersz(__Waluta).ToString.ToUpper & "" <> "PLN" Then

                                        ss += vbCrLf & "<WalutaDoVAT>" & "PLN" & "</WalutaDoVAT>"

                                    End If
                                End If


                                ' With an automatic rate only DataKur from its column can be
                                ' added. KursL is written in the manual-rate branch only.
                                If CheckBox_Kurs_Reczny.Checked = False Then

                                    If __DataKur.Trim.ToUpper <> "BRAK" Then
                                        If JK_Null(wiersz(__DataKur), "").ToString.Trim <> "" Then
                                            ss = ss & "" _
                                                & vbCrLf & "<DataKur>" & wiersz(__DataKur) & "" & "</DataKur>"
                                        End If

                                    End If

                                Else


                                    If __DataKur.Trim.ToUpper <> "BRAK" Then
                                        If JK_Null(wiersz(__DataKur), "").ToString.Trim <> "" Then
                                            ss = ss & "" _
                                                & vbCrLf & "<DataKur>" & wiersz(__DataKur) & "" & "</DataKur>"
                                        End If
                                    Else

                                        ' Each candidate starts at Now, so a BRAK or empty date
                                        ' still yields a value. Like the XML dates above, these
                                        ' columns are day counts added to 1800-12-28.
                                        Dim _KursData_Wystawienia As Date

                                        _KursData_Wystawienia = Now
                                        Dim _KursData_Operacji As Date
                                        _KursData_Operacji = Now
                                        Dim _KursData_Wplywu As Date
                                        _KursData_Wplywu = Now

                                        If __Data_wystawienia.Trim.ToUpper <> "BRAK" Then

                                            If wiersz(__Data_wystawienia) & "" <> "" Then
                                                _KursData_Wystawienia = DateAdd(DateInterval.Day, wiersz(__Data_wystawienia), CDate("1800-12-28"))
                                            End If

                                        End If

                                        If wiersz.Item("TrN_VatTyp") = 2 Then

                                            If __Data_sprzedazy.Trim.ToUpper <> "BRAK" Then

                                                If wiersz(__Data_sprzedazy) & "" <> "" Then
                                                    _KursData_Operacji = DateAdd(DateInterval.Day, wiersz(__Data_sprzedazy), CDate("1800-12-28"))
                                                End If

                                            End If

                                        Else


                                            If __Data_zakupu.Trim.ToUpper <> "BRAK" Then

                                                If wiersz(__Data_zakupu) & "" <> "" Then
                                                    _KursData_Operacji = DateAdd(DateInterval.Day, wiersz(__Data_zakupu), CDate("1800-12-28"))
                                                End If

                                            End If

                                        End If


                                        If __Data_wplywu.Trim.ToUpper <> "BRAK" Then

                                            If wiersz(__Data_wplywu) & "" <> "" Then
                                                _KursData_Wplywu = DateAdd(DateInterval.Day, wiersz(__Data_wplywu), CDate("1800-12-28"))
                                            End If

                                        End If

                                        ' The value is what JK_MIN returns for the issue date and
                                        ' for the nested JK_MIN of the operation and receipt
                                        ' dates. Sales take the operation date from Data_sprzedazy
                                        ' and purchases from Data_zakupu.
                                        ss = ss & "" _
                                            & vbCrLf & "<DataKur>" & JK_MIN(_KursData_Wystawienia, JK_MIN(_KursData_Operacji, _KursData_Wplywu)) & "</DataKur>"

                                    End If

                                    ' KursL is copied from its column unchanged and only for
                                    ' documents in a currency other than PLN with a manual rate.
                                    If __KursL.Trim.ToUpper <> "BRAK" Then
                                        ss = ss & "" _
                                            & vbCrLf & "<KursL>" & wiersz(__KursL) & "" & "</KursL>"
                                    End If

                                End If
                            End If

                        End If

                        ' The category comes from Kategoria_P for sales or Kategoria_K for
                        ' purchases. Only when that setting is BRAK is the matching _stala setting
                        ' used, and its value is also read as a column name of the row.
                        If wiersz.Item("TrN_VatTyp") = 2 Then
                            If __Kategoria_P.Trim.ToUpper <> "BRAK" Then
                                ss = ss & "" _
                                & vbCrLf & "<Kategoria><![CDATA[" & wiersz(__Kategoria_P) & "]]></Kategoria>"

                            Else
                                If __Kategoria_P_stala.Trim.ToUpper <> "BRAK" Then
                                    ss = ss & "" _
                                     & vbCrLf & "<Kategoria><![CDATA[" & wiersz(__Kategoria_P_stala) & "]]></Kategoria>"
                                End If
                            End If
                        Else

                            If __Kategoria_K.Trim.ToUpper <> "BRAK" Then
                                ss = ss & "" _
                                    & vbCrLf & "<Kategoria><![CDATA[" & wiersz(__Kategoria_K) & "]]></Kategoria>"
                            Else
                                If __Kategoria_K_stala.Trim.ToUpper <> "BRAK" Then
                                    ss = ss & "" _
                                        & vbCrLf & "<Kategoria><![CDATA[" & wiersz(__Kategoria_K_stala) & "]]></Kategoria>"

                                End If
                            End If

                        End If

                        ' KategoriaOpis is read from the column named in Opis and goes into the
                        ' header, not the positions.
                        If __Opis.Trim.ToUpper <> "BRAK" Then
                            ss = ss & "" _
                               & vbCrLf & "<KategoriaOpis><![CDATA[" & wiersz(__Opis) & "]]></KategoriaOpis>"
                        End If

                        ' KursDoKsiegowania 1 is written only when the named column holds Tak. Any
                        ' other value leaves the element out instead of writing 0.
                        If __Inny_kurs_do_księgowania.Trim.ToUpper <> "BRAK" Then

                            If wiersz.Item(__Inny_kurs_do_księgowania).ToString.ToUpper & "" = "TAK" Then

                                ss += vbCrLf & "<KursDoKsiegowania>" & 1 & "</KursDoKsiegowania>"

                            End If

                        End If

                        ' Korekta from its column is 1 when the value is Tak, in any case, and 0
                        ' otherwise.
                        If __Korekta.Trim.ToUpper <> "BRAK" Then
                            ss = ss & "" _
                                & vbCrLf & "<Korekta>" & IIf(wiersz(__Korekta).ToString.ToUpper & "" = "TAK", 1, 0) & "</Korekta>"


                        End If

                        ' With Korekta_Numer set, a Korekta element is added that is 1 when the
                        ' number is not empty, and KorektaDo carries the number upper-cased. When
                        ' both Korekta settings are active, the header holds two Korekta elements.
                        If __Korekta_Numer.Trim.ToUpper <> "BRAK" Then

                            ss = ss & "" _
                                & vbCrLf & "<Korekta>" & IIf(wiersz(__Korekta_Numer).ToString.ToUpper & "" <> "", 1, 0) & "</Korekta>"

                            ss = ss & "" _
                                & vbCrLf & "<KorektaDo><![CDATA[" & wiersz(__Korekta_Numer).ToString.ToUpper & "]]></KorektaDo>"

                        End If

                        ' The header ends with an open Pozycje element. It is closed when the next
                        ' document starts or after the loop.
                        ss = ss & "" _
                            & vbCrLf & "<Pozycje>"

                        Myfile.Write(ss)
                        Myfile.Flush()
                        ss = ""

                    End If

                    ' The load joins every element of the document, so each VAT row comes once
                    ' per element. As in the grid, only the copy with TrE_Pozycja = 1 becomes a
                    ' Pozycja, including when it is the row that opened the document.
                    If wiersz("TrE_Pozycja") <> 1 Then Continue For

                    ' Each Pozycja is built in ss2, so ss holds only an unwritten header. After a
                    ' header write ss is empty, and the Catch uses that to tell whether a header
                    ' was left half built.
                    Dim ss2 As String

                    ss2 = "" _
                    & vbCrLf & "<Pozycja>"


                    If __Kategoria_POS.Trim.ToUpper <> "BRAK" Then

                        ss2 = ss2 + "" _
                            & vbCrLf + "<Kategoria><![CDATA[" & wiersz(__Kategoria_POS) & "]]></Kategoria>"

                    End If

                    If __Kategoria_POS2.Trim.ToUpper <> "BRAK" Then

                        ss2 = ss2 + "" _
                            & vbCrLf + "<Kategoria2><![CDATA[" & wiersz(__Kategoria_POS2) & "]]></Kategoria2>"

                    End If


                    If __STAWKA_VAT.Trim.ToUpper <> "BRAK" Then

                        ' NP and ZW are written as rate 0 with flag 4 or 1, as the comment lines
                        ' below say. Any other value goes through the numeric branch.
                        If wiersz(__STAWKA_VAT).ToString.Trim = "NP" Or wiersz(__STAWKA_VAT).ToString.Trim = "ZW" Then
                            If wiersz(__STAWKA_VAT).ToString.Trim() = "NP" Then
                                'ZW = flaga 1, stawka 0%
                                'NP = flaga 4, stawka 0%

                                ss2 = ss2 + "" _
                                    & vbCrLf + "<Stawka>" & 0 & "</Stawka>"

                                ss2 = ss2 + "" _
                                    & vbCrLf + "<Flaga>" & 4 & "</Flaga>"
                            Else
                                ss2 = ss2 + "" _
                                    & vbCrLf + "<Stawka>" & 0 & "</Stawka>"

                                ss2 = ss2 + "" _
                                    & vbCrLf + "<Flaga>" & 1 & "</Flaga>"
                            End If
                        Else

                            ' A numeric rate below 1 is read as a fraction and multiplied by 100,
                            ' so 0.5 becomes 50. A rate of 1 or more, such as 23, is written as
                            ' its text. If the comparison throws because the text cannot be read
                            ' as a number, the Catch writes the text with any % removed.
                            Try
                                If wiersz(__STAWKA_VAT) < 1 Then
                                    ss2 = ss2 + "" _
                                        & vbCrLf + "<Stawka>" & (wiersz(__STAWKA_VAT) & "") * 100 & "</Stawka>"

                                Else
                                    ss2 = ss2 + "" _
                                        & vbCrLf + "<Stawka>" & (wiersz(__STAWKA_VAT) & "").ToString.Replace("%", "") & "</Stawka>"
                                End If

                            Catch ex As Exception
                                ss2 = ss2 + "" _
                                    & vbCrLf + "<Stawka>" & (wiersz(__STAWKA_VAT) & "").ToString.Replace("%", "") & "</Stawka>"
                            End Try


                        End If

                    End If

                    ' Status_VAT maps the column values 0, 1 and 2 to Flaga 1, 2 and 4, and any
                    ' other value adds nothing. Together with an NP or ZW rate, this gives a
                    ' second Flaga in the same Pozycja.
                    If __Status_VAT.Trim.ToUpper <> "BRAK" Then
                        Dim s1 As String
                        s1 = wiersz(__Status_VAT).ToString.ToUpper & ""

                        If s1 = "0" Then
                            'Towary i usługi krajowe
                            ss2 = ss2 + "" _
                                & vbCrLf & "<Flaga>" & 1 & "</Flaga>"

                        ElseIf s1 = "1" Then
                            'Zryczałtowane dla kasjerów (marża)
                            ss2 = ss2 + "" _
                                & vbCrLf & "<Flaga>" & 2 & "</Flaga>"

                        ElseIf s1 = "2" Then
                            'Zwolnione dla kasjerów	
                            ss2 = ss2 + "" _
                                & vbCrLf & "<Flaga>" & 4 & "</Flaga>"

                        End If
                    End If

                    ' Sales read Odliczenia from the UWZ_W_PROPORCJI text, compared after ToUpper.
                    ' So uwzględniaj in any case gives 1, nie uwzględniaj gives 0 and tylko w
                    ' mianowniku gives 2.
                    If wiersz.Item("TrN_VatTyp") = 2 Then
                        If __UWZ_W_PROPORCJI.Trim.ToUpper <> "BRAK" Then

                            Dim s1 As String
                            s1 = wiersz(__UWZ_W_PROPORCJI).ToString.ToUpper & ""

                            If s1 = "UWZGLĘDNIAJ" Then
                                ss2 = ss2 + "" _
                                  & vbCrLf & "<Odliczenia>" & 1 & "</Odliczenia>"

                            ElseIf s1 = "NIE UWZGLĘDNIAJ" Then
                                ss2 = ss2 + "" _
                                  & vbCrLf & "<Odliczenia>" & 0 & "</Odliczenia>"
                            ElseIf s1 = "TYLKO W MIANOWNIKU" Then
                                ss2 = ss2 + "" _
                                  & vbCrLf & "<Odliczenia>" & 2 & "</Odliczenia>"

                            End If

                        End If
                    Else


                        ' Purchases read a numeric code instead: 1 gives 1, 2 gives 0 and 3 gives
                        ' 2, following the mapping in the comment lines below. Other values add
                        ' nothing.
                        If __ODLICZENIA_VAT.Trim.ToUpper <> "BRAK" Then

                            Dim s1 As String
                            s1 = wiersz(__ODLICZENIA_VAT).ToString.ToUpper & ""

                            If s1 = "1" Then
                                'Odliczenia.
                                '0 — NIE UWZGLĘDNIAJ
                                '1 — UWZGLĘDNIAJ
                                '2 — TYLKO W MIANOWNIKU

                                ss2 = ss2 + "" _
                                  & vbCrLf & "<Odliczenia>" & 1 & "</Odliczenia>"

                            ElseIf s1 = "2" Then
                                ss2 = ss2 + "" _
                                  & vbCrLf & "<Odliczenia>" & 0 & "</Odliczenia>"

                            ElseIf s1 = "3" Then
                                ss2 = ss2 + "" _
                                  & vbCrLf & "<Odliczenia>" & 2 & "</Odliczenia>"

                            End If
                        End If


                        ' RodzajZakupu keeps 1, 2, 3 and 7 but reorders the rest: source 5 gives
                        ' 4, 6 gives 5 and 4 gives 6. The text is compared without trimming, so a
                        ' value with spaces around it matches nothing.
                        If __Rodzaj_zakupu.Trim.ToUpper <> "BRAK" Then
                            Dim s11 As String
                            s11 = wiersz(__Rodzaj_zakupu).ToString

                            If s11 = "1" Then
                                ss2 = ss2 + "" _
                                  & vbCrLf & "<RodzajZakupu>" & 1 & "</RodzajZakupu>"
                            ElseIf s11 = "2" Then
                                ss2 = ss2 + "" _
                                  & vbCrLf & "<RodzajZakupu>" & 2 & "</RodzajZakupu>"

                            ElseIf s11 = "3" Then
                                ss2 = ss2 + "" _
                                 & vbCrLf & "<RodzajZakupu>" & 3 & "</RodzajZakupu>"

                            ElseIf s11 = "5" Then
                                ss2 = ss2 + "" _
                                 & vbCrLf & "<RodzajZakupu>" & 4 & "</RodzajZakupu>"

                            ElseIf s11 = "6" Then
                                ss2 = ss2 + "" _
                                 & vbCrLf & "<RodzajZakupu>" & 5 & "</RodzajZakupu>"

                            ElseIf s11 = "4" Then
                                ss2 = ss2 + "" _
                                 & vbCrLf & "<RodzajZakupu>" & 6 & "</RodzajZakupu>"

                            ElseIf s11 = "7" Then
                                ss2 = ss2 + "" _
                                  & vbCrLf & "<RodzajZakupu>" & 7 & "</RodzajZakupu>"

                            End If
                        End If
                    End If

                    ' Netto and VAT come from the amount columns in the document currency. The
                    ' system-currency amounts are added only for rows whose currency is not PLN,
                    ' under the same test as the header.
                    If __NETTOWal.Trim.ToUpper <> "BRAK" Then
                        ss2 = ss2 + "" _
                            & vbCrLf + "<Netto>" & wiersz(__NETTOWal) & "" & "</Netto>"
                    End If

                    If __VATWal.Trim.ToUpper <> "BRAK" Then
                        ss2 = ss2 + "" _
                            & vbCrLf + "<VAT>" & wiersz(__VATWal) & "" & "</VAT>"
                    End If

                    If __Waluta.Trim.ToUpper <> "BRAK" Then
                        If wiersz(__Waluta) & "" <> "PLN" Then

                            If __NettoSys.Trim.ToUpper <> "BRAK" Then
                                ss2 = ss2 & "" _
                                    & vbCrLf & "<NettoSys>" & wiersz.Item(__NettoSys) & "" & "</NettoSys>"

                            End If

                            If __NettoSysDoVAT.Trim.ToUpper <> "BRAK" Then
                                ss2 = ss2 & "" _
                                    & vbCrLf & "<NettoSysDoVAT>" & wiersz.Item(__NettoSysDoVAT) & "" & "</NettoSysDoVAT>"
                            End If

                            If __VATSys.Trim.ToUpper <> "BRAK" Then
                                ss2 = ss2 & "" _
                                    & vbCrLf & "<VATSys>" & wiersz.Item(__VATSys) & "" & "</VATSys>"
                            End If

                            If __VATSysDoVAT.Trim.ToUpper <> "BRAK" Then
                                ss2 = ss2 & "" _
                                    & vbCrLf & "<VATSysDoVAT>" & wiersz.Item(__VATSysDoVAT) & "" & "</VATSysDoVAT>"
                            End If

                        End If


                    End If

                    ss2 = ss2 & "" _
                        & vbCrLf & "</Pozycja>"

                    Myfile.Write(ss2)
                    Myfile.Flush()
                    ' Here ss is cleared, not ss2. After a header write ss is already empty, so
                    ' the Catch sees no pending header.
                    ss = ""

                Catch ex As Exception
                    If Not IsNothing(ex.InnerException) Then
                        Form_Status_Dodaj_Opis("#CBłąd generowania zapisu VAT! " & vbCrLf & ex.Message & vbCrLf & ex.InnerException.Message, False, "")
                    Else
                        Form_Status_Dodaj_Opis("#CBłąd generowania zapisu VAT! " & vbCrLf & ex.Message, False, "")
                    End If

                    ' A header that failed is written as far as it was built, with its Pozycje
                    ' opened, so the file stays well-formed. The document's export record is
                    ' taken back once, so the not-exported filters offer it again.
                    If ss <> "" Then
                        Myfile.Write(ss & vbCrLf & "<Pozycje>")
                        Myfile.Flush()
                        ss = ""
                    End If

                    ' Dok holds the current document once its header step has begun, so only the
                    ' first failing row of a document reaches the undo. The statement passes Dok
                    ' as @p0, counts the record down and deletes it when the count reaches 0.
                    If Dok_Blad <> Dok Then
                        Dok_Blad = Dok
                        Tabela_WykonajPolecenie("update JK_XL_VATdoPliku set JK_XL_VATdoPliku_ILE = JK_XL_VATdoPliku_ILE - 1 where JK_XL_VATdoPliku_TraNagID = @p0; " _
                                                & "delete from JK_XL_VATdoPliku where JK_XL_VATdoPliku_TraNagID = @p0 and JK_XL_VATdoPliku_ILE = 0", False, 0, Dok)
                    End If
                End Try

            Next

            ' The outer check already ensures rows, so the last document and the root are always
            ' closed here, whatever state the last row left.
            If _DataTable.Rows.Count > 0 Then
                ss += vbCrLf & "</Pozycje>"
                ss += vbCrLf & "</Dokument>"

                ss += vbCrLf & "</Dokumenty>"

                Myfile.Write(ss)
                Myfile.Flush()
                ss = ""

            End If

            Myfile.Close()

            TSL_Status.Text = "Koniec eksportu."
            Form_Status_Dodaj_Opis("Koniec eksportu.", False, "")

            My.Application.DoEvents()

        End If

    End Sub


    ''' <summary>
    ''' Saving goes through Zapisz_XML, which also disables this button afterwards.
    ''' </summary>
    Private Sub Button_Zapisz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zapisz.Click

        Zapisz_XML()

    End Sub

    ''' <summary>
    ''' The constructor sets the registry scope to the current user before the designer code runs.
    ''' It then registers each setting with name, default, group and, for Tak/Nie settings, the
    ''' allowed choices. Several column settings default to BRAK, the word Generuj_Plik checks for
    ''' to leave an element out.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        JK_Rejestry.JK_Rejestry_CurrentUser = True
        InitializeComponent()

        'Parametry programu
        MyApp_Par_Dodatkowe.AddNew("NIP", "wprowadź NIP firmy", "NIP firmy", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Katalog plików na dysku", "c:\", "Lokalizacja plików", Nothing)

        MyApp_Par_Dodatkowe.AddNew("Czy jest obsługa kont po stronie XL-a <Tak/Nie>", "Nie", "Filtrowanie dokumentów", New String() {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Czy kontrolować poprawność struktury NIP <Tak/Nie>", "Tak", "Filtrowanie dokumentów", New String() {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Czy aktualizować dane kontrahentów na podstawie GUS <Tak/Nie>", "Tak", "Filtrowanie dokumentów", New String() {"Tak", "Nie"})

        ' The value is pasted into an SQL IN list, so it must be comma-separated numbers. The
        ' default gives TrN_GIDTyp in (2033,1521).
        MyApp_Par_Dodatkowe.AddNew("Warunek dla TrN_GIDTyp", "2033,1521", "Filtrowanie dokumentów", Nothing)
        ' Each comma-separated entry becomes a LIKE prefix test on konto during the load, but only
        ' when account handling is Tak.
        MyApp_Par_Dodatkowe.AddNew("Warunek dla Kont", "700,701,702", "Filtrowanie dokumentów", Nothing)


        ' The sort setting accepts the four codes named in its text. Any other value sorts by
        ' Akronim and then Dokument.
        MyApp_Par_Dodatkowe.AddNew("Sortowanie dokumentów < KNT+DOK, DOK+KNT, D.OPER+DOK+KNT, D.OPER+KNT+DOK", "DOK+KNT", "Nagłówek dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Waluta", "TrN_Waluta", "Nagłówek dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Rejestr", "TrN_VatRejestr", "Nagłówek dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("Data_wystawienia", "TrN_Data2", "Nagłówek dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Data_sprzedazy", "TrN_Data3", "Nagłówek dokumentu", Nothing)

        ' The default for the receipt date is an SQL expression that joins TrN_VatRok,
        ' TrN_VatMiesiac and TrN_VatDzien with hyphens, rather than a plain column name.
        MyApp_Par_Dodatkowe.AddNew("Data_wpływu", "CONVERT(char(4), TrN_VatRok) + '-' + CONVERT(char(2), TrN_VatMiesiac) + '-' + CONVERT(char(2), TrN_VatDzien)", "Nagłówek dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Data_zakupu", "TrN_Data3", "Nagłówek dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("Termin", "TrN_Termin", "Nagłówek dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Korekta", "TrN_VatKorekta", "Nagłówek dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Korekta_Numer", "TrN_NrKorekty", "Nagłówek dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("ODLICZENIA_VAT", "TRV_OdliczeniaVat", "Nagłówek dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("STAWKA_VAT", "TRV_StawkaPod", "Nagłówek dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("Status_VAT", "TRV_FlagaVat", "Nagłówek dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Rodzaj_zakupu", "TRV_RodzajZakupu", "Nagłówek dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("Forma_Platnosci", "TrN_FormaNazwa", "Nagłówek dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("KursL", "TrN_KursL", "Nagłówek dokumentu", Nothing)

        ' The default is a list of pairs separated by ';', with the two halves of each pair joined
        ' by '#'. The first half is the value to replace and the second its text.
        MyApp_Par_Dodatkowe.AddNew("Sposob_rozliczenia", "TrN_ExpoNorm", "Nagłówek dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Sposob_rozliczenia_Mapowanie", "10#dostawa/nabycie wewnątrzwspólnotowa;12#dostawa/nabycie wewnątrzunijna trójstrona;1#krajowa;...#eksport/import;...#Spoza obszaru UE;...#eksport - zwrot VAT;...#Z obszaru UE;...#krajowa - podatnikiem jest nabywca;...#dostawa poza terytorium kraju;...#poza terytorium kraju (stawka NP)", "Nagłówek dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("JPK_FA <Tak/Nie>", "Tak", "Nagłówek dokumentu", New String() {"Tak", "Nie"})


        MyApp_Par_Dodatkowe.AddNew("Kategoria_P", "BRAK", "Pozycje dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Kategoria_K", "BRAK", "Pozycje dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("Kategoria_P_stala", "BRAK", "Pozycje dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Kategoria_K_stala", "BRAK", "Pozycje dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("Opis", "BRAK", "Pozycje dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("PLATNOSC_VAT_W_PLN", "BRAK", "Pozycje dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("NETTOWal", "Netto", "Pozycje dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("NettoSys", "Netto", "Pozycje dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("NettoSysDoVAT", "Netto", "Pozycje dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("VATWal", "VAT", "Pozycje dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("VATSys", "VAT", "Pozycje dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("VATSysDoVAT", "VAT", "Pozycje dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("Kategoria_POS", "Konto", "Pozycje dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Kategoria_POS2", "BRAK", "Pozycje dokumentu", Nothing)

        MyApp_Par_Dodatkowe.AddNew("Inny_kurs_do_księgowania", "BRAK", "Pozycje dokumentu", Nothing)
        MyApp_Par_Dodatkowe.AddNew("UWZ_W_PROPORCJI", "BRAK", "Pozycje dokumentu", Nothing)


        MyApp_Par_Dodatkowe.AddNew("DataKur", "BRAK", "Pozycje dokumentu", Nothing)

        JK_Dodaj_Handler_MouseEnter_Leave(Me)

        _Wspolpraca_Z_Optima = False
        _Wspolpraca_Z_Subiekt = False
        _Sprawdzac_Wersje = True

        _Wymus_Pobranie_Licencji = True
        Ustal_Connection(Me, "KB;KP", True)

        ' If the form's Tag is False at this point, End stops the whole application before
        ' sprawdz_tabele touches the database.
        If Me.Tag = False Then
            End
        End If

        ' sprawdz_tabele runs on every start, so the tracking table and both views exist before
        ' any load or save uses them.
        sprawdz_tabele()

    End Sub

    ''' <summary>
    ''' Reads sql.txt, sql2.txt and sql3.txt from the application folder. The table script is
    ''' wrapped in IF NOT EXISTS on a sysobjects entry of type U, so it must be valid inside
    ''' BEGIN...END. Each view script runs whole and only when sysobjects has no view of that name.
    ''' A missing file throws from StreamReader inside the constructor.
    ''' </summary>
    Private Sub sprawdz_tabele()
        Dim reader As New StreamReader(JK_LastChar(My.Application.Info.DirectoryPath, "\") & "sql.txt")
        Dim _sql As String
        _sql = ""

        _sql = reader.ReadToEnd()
        reader.Close()

        Dim _s As String
        _s = ""

        _s += "IF not EXISTS (SELECT * FROM sysobjects WHERE name = 'JK_XL_VATdoPliku' AND type in (N'U') )" & vbCrLf
        _s += "begin" & vbCrLf
        _s += _sql & vbCrLf
        _s += "end" & vbCrLf

        Tabela_WykonajPolecenie(_s, False, 0)

        Dim _Widok As DataTable

        _Widok = Tabela_Select("*", "sysobjects", "name = 'JK_XL_VATdoPliku_View' AND type in (N'V')", "", False, 0)


        If _Widok.Rows.Count = 0 Then

            reader = New StreamReader(JK_LastChar(My.Application.Info.DirectoryPath, "\") & "sql2.txt")

            _sql = reader.ReadToEnd()
            reader.Close()

            Tabela_WykonajPolecenie(_sql, False, 0)

        End If


        Dim _Widok2 As DataTable

        _Widok2 = Tabela_Select("*", "sysobjects", "name = 'JK_XL_VATdoPliku_View2' AND type in (N'V')", "", False, 0)

        If _Widok2.Rows.Count = 0 Then

            reader = New StreamReader(JK_LastChar(My.Application.Info.DirectoryPath, "\") & "sql3.txt")

            _sql = reader.ReadToEnd()
            reader.Close()

            Tabela_WykonajPolecenie(_sql, False, 0)

        End If

    End Sub

    ''' <summary>
    ''' Disabling the button after writing means the same rows cannot be saved again without a new
    ''' load. Saving them again would otherwise raise their export counts once more.
    ''' </summary>
    Private Sub Zapisz_XML()

        Generuj_Plik()
        Button_Zapisz.Enabled = False

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Button_Zapisz.Enabled = False
    End Sub

    ''' <summary>
    ''' DateTimePicker1 can be edited only while CheckBox2 replaces the purchase DataZap with a
    ''' fixed date.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        DateTimePicker1.Enabled = CheckBox2.Checked
    End Sub

    ''' <summary>
    ''' The rate-type combo is disabled while a manual rate is chosen, because Generuj_Plik then
    ''' writes &amp;lt;--&amp;gt; instead of its value.
    ''' </summary>
    Private Sub CheckBox_Kurs_Reczny_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Kurs_Reczny.CheckedChanged

        If CheckBox_Kurs_Reczny.Checked = True Then
            ComboBox_Waluta.Enabled = False
        Else
            ComboBox_Waluta.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Builds and runs the document query, filters out bad NIPs, collects JPK codes, optionally
    ''' refreshes contractor data and fills the grid. Every step works on the shared _DataTable that
    ''' Generuj_Plik later exports.
    ''' </summary>
    Private Sub Button_WczytajDane_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_WczytajDane.Click

        Dim Czy_jest_obsluga_kont As Boolean
        ' The account setting is read fresh on each click. Tak selects JK_XL_VATdoPliku_View and
        ' the account prefix filter; Nie selects View2 and a computed Dokument column.
        Czy_jest_obsluga_kont = Rejestr_Odczytaj("Czy jest obsługa kont po stronie XL-a <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK"

        ' Odczytaj_Parametry_Kolumn must return True. Otherwise only a configuration error is
        ' shown, and the grid and _DataTable stay as they were.
        If Module_KNT.Odczytaj_Parametry_Kolumn = True Then

            Try

                Dim __Sort As String
                __Sort = "Akronim,Dokument"

                ' The sort codes become ORDER BY lists, and the D.OPER variants sort by TrN_Data3
                ' first. Grouping by document in Generuj_Plik relies on Dokument being among the
                ' sort keys.
                Select Case __Sortowanie
                    Case "KNT+DOK"
                        __Sort = "Akronim,Dokument"

                    Case "DOK+KNT"
                        __Sort = "Dokument,Akronim"

                    Case "D.OPER+DOK+KNT"
                        __Sort = "TrN_Data3,Dokument,Akronim"

                    Case "D.OPER+KNT+DOK"
                        __Sort = "TrN_Data3,Akronim,Dokument"

                End Select

                Dim _TrN_GIDTyp As String
                _TrN_GIDTyp = ""

                _TrN_GIDTyp = Rejestr_Odczytaj("Warunek dla TrN_GIDTyp", False).ToString.Trim

                ' An empty type list skips the query and shows a configuration error that names
                ' this setting.
                If _TrN_GIDTyp.Trim <> "" Then

                    Dim _Pola As String
                    _Pola = ""

                    Dim _Tabele As String
                    _Tabele = ""

                    Dim SqlWhere As String
                    SqlWhere = ""

                    If Czy_jest_obsluga_kont Then

                        ' Joining TraElem gives one row per VAT row and document element. That is
                        ' why the grid and Generuj_Plik pick the rows with TrE_Pozycja = 1.
                        _Pola = "JK_XL_VATdoPliku_View.*, CDN.TraNag.*, CDN.TraVat.*, CDN.KntKarty.*, CDN.TraElem.*"

                        _Tabele = "JK_XL_VATdoPliku_View INNER JOIN CDN.TraNag ON JK_XL_VATdoPliku_View.TrNGIDNumer = CDN.TraNag.TrN_GIDNumer INNER JOIN CDN.TraVat ON CDN.TraNag.TrN_GIDTyp = CDN.TraVat.TrV_GIDTyp AND CDN.TraNag.TrN_GIDNumer = CDN.TraVat.TrV_GIDNumer INNER JOIN CDN.KntKarty ON CDN.TraNag.TrN_KntNumer = CDN.KntKarty.Knt_GIDNumer INNER JOIN CDN.TraElem ON CDN.TraNag.TrN_GIDNumer = CDN.TraElem.TrE_GIDNumer"

                    Else


                        _Pola = "JK_XL_VATdoPliku_View2.*, CDN.TraNag.*, CDN.TraVat.*, CDN.KntKarty.*, CDN.TraElem.*"

                        _Tabele = "JK_XL_VATdoPliku_View2 INNER JOIN CDN.TraNag ON JK_XL_VATdoPliku_View2.TrNGIDNumer = CDN.TraNag.TrN_GIDNumer INNER JOIN CDN.TraVat ON CDN.TraNag.TrN_GIDTyp = CDN.TraVat.TrV_GIDTyp AND CDN.TraNag.TrN_GIDNumer = CDN.TraVat.TrV_GIDNumer INNER JOIN CDN.KntKarty ON CDN.TraNag.TrN_KntNumer = CDN.KntKarty.Knt_GIDNumer INNER JOIN CDN.TraElem ON CDN.TraNag.TrN_GIDNumer = CDN.TraElem.TrE_GIDNumer"


                    End If

                    Dim _Warunek_Kont As String
                    _Warunek_Kont = ""

                    ' For prefixes 700,701,702 the loop builds "or konto like '700%' or konto like
                    ' '701%' or konto like '702%' ". Mid from position 3 then drops the leading
                    ' "or". Apostrophes in a prefix are doubled for the SQL literal.
                    If Czy_jest_obsluga_kont Then
                        If Rejestr_Odczytaj("Warunek dla Kont", False).ToString.Trim <> "" Then

                            Dim items As String() = Rejestr_Odczytaj("Warunek dla Kont", False).ToString.Trim.Split(","c)

                            For Each item As String In items
                                _Warunek_Kont += "or konto like '" & Replace(item, "'", "''") & "%' "
                            Next

                            _Warunek_Kont = Mid(_Warunek_Kont, 3)

                        End If
                    End If

                    ' The type list is inserted as it stands: the default gives " TrN_GIDTyp in
                    ' (2033,1521) ".
                    SqlWhere = " TrN_GIDTyp in (" & _TrN_GIDTyp & ") "

                    ' The radio buttons choose the rows. RB_Tak_Data takes exported documents in
                    ' the date range, RB_Nie takes not-exported documents of any date, RB_Nie_Data
                    ' takes not-exported documents in the range and RB_Tak_Nie_Data takes every
                    ' document in the range. A document counts as exported when a JK_XL_VATdoPliku
                    ' record exists for it.
                    If RB_Tak_Data.Checked = True Then

                        SqlWhere = SqlWhere & " and  exists(select JK_XL_VATdoPliku_TraNagID from dbo.JK_XL_VATdoPliku where JK_XL_VATdoPliku_TraNagID = TrN_GIDNumer)"
                        ' TrN_Data2 is a day count turned into a datetime by DATEADD from
                        ' 1800-12-28. Both bounds are yyyy-MM-dd dates at midnight, so documents
                        ' dated on either chosen day are included.
                        SqlWhere = SqlWhere _
                                   & " and ( DATEADD(day, CDN.TraNag.TrN_Data2, CONVERT(datetime, '1800-12-28', 120)) >= '" & Format(DTP_Od.Value, "yyyy-MM-dd") _
                                   & "' and DATEADD(day, CDN.TraNag.TrN_Data2, CONVERT(datetime, '1800-12-28', 120)) <= '" & Format(DTP_Do.Value, "yyyy-MM-dd") _
                                   & "' ) "

                    End If

                    If RB_Nie.Checked = True Then
                        SqlWhere = SqlWhere & " and not exists(select JK_XL_VATdoPliku_TraNagID from dbo.JK_XL_VATdoPliku where JK_XL_VATdoPliku_TraNagID = TrN_GIDNumer)"
                    End If

                    If RB_Nie_Data.Checked = True Then

                        SqlWhere = SqlWhere & " and not exists(select JK_XL_VATdoPliku_TraNagID from dbo.JK_XL_VATdoPliku where JK_XL_VATdoPliku_TraNagID = TrN_GIDNumer)"

                        SqlWhere = SqlWhere _
                                  & " and ( DATEADD(day, CDN.TraNag.TrN_Data2, CONVERT(datetime, '1800-12-28', 120)) >= '" & Format(DTP_Od.Value, "yyyy-MM-dd") _
                                  & "' and DATEADD(day, CDN.TraNag.TrN_Data2, CONVERT(datetime, '1800-12-28', 120)) <= '" & Format(DTP_Do.Value, "yyyy-MM-dd") _
                                  & "' ) "


                    End If

                    If RB_Tak_Nie_Data.Checked = True Then

                        SqlWhere = SqlWhere _
                                  & " and ( DATEADD(day, CDN.TraNag.TrN_Data2, CONVERT(datetime, '1800-12-28', 120)) >= '" & Format(DTP_Od.Value, "yyyy-MM-dd") _
                                  & "' and DATEADD(day, CDN.TraNag.TrN_Data2, CONVERT(datetime, '1800-12-28', 120)) <= '" & Format(DTP_Do.Value, "yyyy-MM-dd") _
                                  & "' ) "


                    End If

                    If _Warunek_Kont.Trim <> "" Then
                        SqlWhere = SqlWhere & " and (" & _Warunek_Kont & ")"
                    End If

                    If Not Czy_jest_obsluga_kont Then

                        Dim _Pola2 As String

                        ' Without account handling, Dokument is computed by CDN.NumerDokumentu
                        ' from View2 columns and added to the field list.
                        _Pola2 = " CDN.NumerDokumentu(View2_GIDTyp, View2_SpiTyp, View2_TrNTyp, View2_TrNNumer, View2_TrNRok, View2_TrNSeria, View2_TrNMiesiac) AS Dokument "

                        _Pola = _Pola & " , " & _Pola2

                    End If

                    ' The demo build prefixes TOP 5, which limits the joined rows returned, not
                    ' the number of documents.
                    _DataTable = Tabela_Select((IIf(_Czy_Wersja_Demo, " TOP  5 ", "") & _Pola), _Tabele, SqlWhere, __Sort, False, 0)

                    Dim Flaga_BLAD As Boolean
                    Flaga_BLAD = False

                    If _Kontroluj_Strukture_NIP Then

                        ' Lista_Napraw maps each Dokument to the verdict of its NIP check. True
                        ' keeps the document and False marks it for removal.
                        Dim Lista_Napraw As New Dictionary(Of String, Boolean)


                        For i As Integer = _DataTable.Rows.Count - 1 To 0 Step -1

                            ' The loop runs from the end, and the first row seen that has a PL or
                            ' blank country and a non-empty NIP decides for its document.
                            ' Documents whose rows all have a foreign country or no NIP never
                            ' enter the list and are kept.
                            If Not Lista_Napraw.ContainsKey(_DataTable.Rows(i)("Dokument")) Then
                                If (_DataTable.Rows(i)("Kraj") & "").ToString.Trim.ToUpper = "PL" Or (_DataTable.Rows(i)("Kraj") & "").ToString.Trim = "" Then

                                    If (_DataTable.Rows(i)("Nip") & "").ToString.Trim <> "" Then

                                        If JK_NIP.JK_Sprawdz_NIP(_DataTable.Rows(i)("Nip")) = False Then

                                            Form_Status_Dodaj_Opis("#CBłędny numer NIP: " & _DataTable.Rows(i)("Nip") & " , dokument: " & _DataTable.Rows(i)("Dokument") & " NIE zostanie wyeksportowany!", False, "")
                                            Flaga_BLAD = True

                                            Lista_Napraw.Add(_DataTable.Rows(i)("Dokument"), False)

                                        Else
                                            Lista_Napraw.Add(_DataTable.Rows(i)("Dokument"), True)

                                        End If

                                    End If

                                End If
                            End If

                        Next

                        ' Every row of a document marked False is deleted. Walking from the end
                        ' keeps the lower indices valid whether Delete removes a row at once or
                        ' only marks it until AcceptChanges.
                        For i As Integer = _DataTable.Rows.Count - 1 To 0 Step -1
                            If Lista_Napraw.ContainsKey(_DataTable.Rows(i)("Dokument")) Then
                                If Lista_Napraw(_DataTable.Rows(i)("Dokument")) = False Then
                                    _DataTable.Rows(i).Delete()
                                End If
                            End If


                        Next
                        ' AcceptChanges removes the rows marked as deleted, so the later loops and
                        ' Generuj_Plik never meet a deleted row.
                        _DataTable.AcceptChanges()

                    End If


                    ' _JPK_ is rebuilt on each load with keys of the form
                    ' GIDTyp^GIDNumer^GIDFirma, the same key Generuj_Plik uses for JPK_kod.
                    _JPK_ = New Dictionary(Of String, String)


                    If _DataTable.Rows.Count > 0 Then


                        Dim __JPK_klucz As String
                        __JPK_klucz = ""

                        Dim _Kod_JPK As String
                        _Kod_JPK = ""


                        ' The first row of a key stores its TrN_DokTypJPK. A later row replaces
                        ' the code only when the stored one is not empty and differs, so a key
                        ' that starts empty stays empty in this pass.
                        For Each __wiersz As DataRow In _DataTable.Rows

                            __JPK_klucz = __wiersz("TrN_GIDTyp") & "^" & __wiersz("TrN_GIDNumer") & "^" & __wiersz("TrN_GIDFirma")

                            _Kod_JPK = __wiersz("TrN_DokTypJPK") & ""

                            If Not _JPK_.ContainsKey(__JPK_klucz) Then
                                _JPK_.Add(__JPK_klucz, _Kod_JPK)
                            Else
                                If _JPK_.ContainsKey(__JPK_klucz) Then

                                    Dim __Stare As String
                                    __Stare = ""

                                    _JPK_.TryGetValue(__JPK_klucz, __Stare)

                                    If __Stare.Trim <> "" And __Stare <> _Kod_JPK Then
                                        _JPK_(__JPK_klucz) = _Kod_JPK
                                    End If

                                End If
                            End If

                        Next

                    End If

                    If _DataTable.Rows.Count > 0 Then

                        Dim __JPKA_klucz As String
                        __JPKA_klucz = ""

                        Dim _Wartosc As String
                        _Wartosc = ""

                        Dim __Pierwsze As DataRow()
                        ' Sorting the same rows up and down gives the lowest and the highest
                        ' type-number pair. TraJPK is then read once for that whole range instead
                        ' of once per document.
                        __Pierwsze = _DataTable.Select(" 1 = 1 ", "TrN_GIDTyp, TrN_GIDNumer, TrN_GIDFirma")

                        Dim __Ostatnie As DataRow()
                        __Ostatnie = _DataTable.Select(" 1 = 1 ", "TrN_GIDTyp desc, TrN_GIDNumer desc, TrN_GIDFirma desc")

                        Dim __SelectJPKA As String
                        ' Type and number are each padded to nine digits and joined, so text order
                        ' is the same as order by type and then number. Type 2033 with number 15
                        ' becomes 000002033000000015. The range can include documents that were
                        ' not loaded; the Select per row filters them out.
                        __SelectJPKA = "(format(TrJ_TrNTyp,'000000000') + format(TrJ_TrNNumer,'000000000') BETWEEN " _
                            & Format(__Pierwsze(0)("TrN_GIDTyp"), "000000000") & Format(__Pierwsze(0)("TrN_GIDNumer"), "000000000") _
                            & " and " _
                            & Format(__Ostatnie(0)("TrN_GIDTyp"), "000000000") & Format(__Ostatnie(0)("TrN_GIDNumer"), "000000000") & ")"

                        Dim JPKA As DataTable
                        JPKA = Tabela_Select("TrJ_TrNTyp, TrJ_TrNFirma, TrJ_TrNNumer, TrJ_TrNLp, TrJ_Wartosc", "CDN.TraJPK", __SelectJPKA, "", False, 0)


                        For Each __wiersz As DataRow In _DataTable.Rows

                            Dim __StareA As String

                            ' Matching ignores TrJ_TrNFirma, which goes into the key instead. The
                            ' TraJPK rows of a document are applied again for each of its joined
                            ' rows, and the last one applied for a key wins.
                            For Each __wiersz_JPK As DataRow In JPKA.Select("(TrJ_TrNTyp = " & __wiersz("TrN_GIDTyp") & ") AND (TrJ_TrNNumer = " & __wiersz("TrN_GIDNumer") & ") ")

                                __JPKA_klucz = __wiersz_JPK("TrJ_TrNTyp") & "^" & __wiersz_JPK("TrJ_TrNNumer") & "^" & __wiersz_JPK("TrJ_TrNFirma")

                                _Wartosc = __wiersz_JPK("TrJ_Wartosc") & ""

                                ' New keys take the TraJPK value. A key already stored by the
                                ' header loop above (also with an empty code) takes it when the two differ.
                                If Not _JPK_.ContainsKey(__JPKA_klucz) Then
                                    _JPK_.Add(__JPKA_klucz, _Wartosc)
                                Else
                                    If _JPK_.ContainsKey(__JPKA_klucz) Then

                                        __StareA = ""
                                        _JPK_.TryGetValue(__JPKA_klucz, __StareA)

                                        If __StareA <> _Wartosc Then
                                            _JPK_(__JPKA_klucz) = _Wartosc
                                        End If

                                    End If

                                End If
                            Next

                        Next

                    End If


                    ' Distinct trimmed NIPs of rows with a PL or blank country are sent to GUS in
                    ' batches of 20. For 45 NIPs the loop sends two batches of 20, and the
                    ' remaining 5 go out after it.
                    If _Aktualizuj_Dane_Z_Gus Then


                        Dim _lista As New List(Of String)



                        For i As Integer = _DataTable.Rows.Count - 1 To 0 Step -1


                            If (_DataTable.Rows(i)("Nip") & "").ToString.Trim <> "" Then
                                If (_DataTable.Rows(i)("Kraj") & "").ToString.Trim.ToUpper = "PL" Or (_DataTable.Rows(i)("Kraj") & "").ToString.Trim = "" Then

                                    If Not _lista.Contains((_DataTable.Rows(i)("Nip") & "").ToString.Trim) Then
                                        _lista.Add((_DataTable.Rows(i)("Nip") & "").ToString.Trim)
                                    End If

                                End If
                            End If
                        Next

                        Dim c As Integer
                        c = 0

                        Dim CNT As Integer
                        CNT = 0

                        Dim _paczka As New List(Of String)

                        ' CNT counts the NIPs in the current batch. It resets to 0 with a new list
                        ' after every 20, and c walks the whole distinct list once.
                        Do While c < _lista.Count
                            CNT = CNT + 1
                            _paczka.Add(_lista(c))
                            c = c + 1

                            If CNT >= 20 Then
                                Pobierz_Dane_GUS(_paczka)
                                CNT = 0
                                _paczka = New List(Of String)
                            End If

                        Loop

                        If _paczka.Count > 0 Then
                            Pobierz_Dane_GUS(_paczka)
                        End If

                    End If

                    ' DT stays a new empty table when no rows remain, so the message below then
                    ' reports 0.
                    Dim DT As New DataTable

                    If _DataTable.Rows.Count > 0 Then
                        ' The grid gets a copy with one row per VAT row, while _DataTable keeps
                        ' all joined rows for Generuj_Plik. CopyToDataTable throws when rows exist
                        ' but none has TrE_Pozycja 1, and the Catch below then shows the error.
                        DT = _DataTable.Select(" TrE_Pozycja = 1 ").CopyToDataTable

                        DGV.AutoGenerateColumns = False
                        DGV.DataSource = DT
                    Else
                        DGV.AutoGenerateColumns = False
                        DGV.DataSource = Nothing
                    End If


                    ' The count shown is of grid rows. A yellow background and an extra line
                    ' appear when the NIP check dropped documents.
                    JK_Komunikat(IIf(Flaga_BLAD, _Tlo.Zolty_0, _Tlo.Zielony_0), _Ikona.Pytanie_0, "Informacja", IIf(Flaga_BLAD, "||Były błedy w NIP-ach, błędne dokumenty zostały pominięte!", "") & "||Wczytano rekordów: " & DT.Rows.Count & "||" & IIf(_Czy_Wersja_Demo, "Wersja DEMO - tylko TOP  5 ", ""), _
                                 "", _Button_Ikona.OK, "", _Button_Ikona.Brak, False, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak)


                    ' This is the only place in this file that enables saving. The filter and date
                    ' handlers disable it again.
                    Button_Zapisz.Enabled = True

                Else

                    JK_Komunikat(_Tlo.Czerwony_0, _Ikona.Błąd_0, "Błąd", "||Prawdopodobnie błędnie określono parametry w konfiguracji!||" & ("Warunek dla TrN_GIDTyp"), _
                                 "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak)

                End If

            Catch ex As Exception
                ' Any exception from the query, NIP, JPK or GUS steps ends here with its message.
                ' Button_Zapisz is not changed, so it keeps the state it had before the click.
                JK_Komunikat(_Tlo.Czerwony_0, _Ikona.Błąd_0, "Błąd", ex.Message & "|||Prawdopodobnie błędnie określono parametry w konfiguracji!", _
                             "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak)

            End Try


        Else
            JK_Komunikat(_Tlo.Czerwony_0, _Ikona.Błąd_0, "Błąd", "|||Prawdopodobnie błędnie określono parametry w konfiguracji!", _
                         "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak)

        End If


    End Sub

    ''' <summary>
    ''' Sends one batch of NIPs to JK_GUS_PobierzDaneWielePodstawowe. The three name lines, city,
    ''' postcode and street of each returned entity are copied into every _DataTable row whose
    ''' trimmed Nip equals the returned Nip; the country stays as loaded.
    ''' </summary>
    Private Sub Pobierz_Dane_GUS(ByVal _pNipy As List(Of String))


        Dim Lista As List(Of Podmiot)
        Lista = JK_GUS_PobierzDaneWielePodstawowe(_pNipy.ToArray, ParWyszukiwaniaWiele.WgNumeruNIP, Me)

        For Each __podmiot In Lista

            For Each wiersz As DataRow In _DataTable.Rows
                If (wiersz("Nip") & "").ToString.Trim = __podmiot.Nip Then
                    wiersz("Nazwa1") = __podmiot.Nazwa1
                    wiersz("Nazwa2") = __podmiot.Nazwa2
                    wiersz("Nazwa3") = __podmiot.Nazwa3
                    wiersz("Miasto") = __podmiot.Adres.Miasto
                    wiersz("KodP") = __podmiot.Adres.KodPocztowy
                    wiersz("Ulica") = __podmiot.Adres.Ulica
                    ' These two assignments change only the returned object, after Ulica has
                    ' already been copied, so the row itself is not affected.
                    __podmiot.Adres.NrDomu = ""
                    __podmiot.Adres.NrLokalu = ""
                End If
            Next

        Next

        ' AcceptChanges commits the overwritten fields, so the rows go back to the Unchanged
        ' state.
        _DataTable.AcceptChanges()

    End Sub

    ''' <summary>
    ''' Choosing not-exported documents in a date range enables both range pickers and disables
    ''' saving until the next load.
    ''' </summary>
    Private Sub RB_Data_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Nie_Data.CheckedChanged

        If RB_Nie_Data.Checked = True Then
            DTP_Od.Enabled = True
            DTP_Do.Enabled = True

            Button_Zapisz.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' RB_Nie filters without dates, so both pickers are disabled. The rows already loaded no
    ''' longer match, so saving is disabled.
    ''' </summary>
    Private Sub RB_Nie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Nie.CheckedChanged

        If RB_Nie.Checked = True Then
            DTP_Od.Enabled = False
            DTP_Do.Enabled = False

            Button_Zapisz.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' The exported-in-range filter needs both pickers, and a changed filter makes the loaded rows
    ''' stale for saving.
    ''' </summary>
    Private Sub RB_Tak_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Tak_Data.CheckedChanged

        If RB_Tak_Data.Checked = True Then
            DTP_Od.Enabled = True
            DTP_Do.Enabled = True

            Button_Zapisz.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Any change to the range start disables saving until the rows are loaded again with the new
    ''' range.
    ''' </summary>
    Private Sub DTP_Od_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DTP_Od.ValueChanged
        Button_Zapisz.Enabled = False
    End Sub

    ''' <summary>
    ''' A changed range end disables saving in the same way as the start date.
    ''' </summary>
    Private Sub DTP_Do_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DTP_Do.ValueChanged
        Button_Zapisz.Enabled = False
    End Sub

    ''' <summary>
    ''' Filtering all documents in a date range enables both pickers and disables saving until the
    ''' next load.
    ''' </summary>
    Private Sub RB_Tak_Nie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Tak_Nie_Data.CheckedChanged

        If RB_Tak_Nie_Data.Checked = True Then
            DTP_Od.Enabled = True
            DTP_Do.Enabled = True

            Button_Zapisz.Enabled = False
        End If

    End Sub

End Class
