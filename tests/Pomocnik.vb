''' <summary>
''' Wspólne dla testów: jeden wątek okien dla wszystkich testów, Form1 otwarty jak przez
''' My.Application z parametrami domyślnymi, kliknięcie, które zamyka i zbiera komunikaty.
''' </summary>
Friend Module Pomocnik

    Private ReadOnly _Kolejka As New BlockingCollection(Of Action)
    Private _Watek As Thread

    Public ReadOnly Katalog As String = IO.Path.Combine(IO.Path.GetTempPath(), "JK_XL_VATdoPliku_testy")

    Public Sub NaWatkuOkien(ByVal _Akcja As Action)
        SyncLock _Kolejka
            If _Watek Is Nothing Then
                _Watek = New Thread(Sub()
                                        For Each _A In _Kolejka.GetConsumingEnumerable()
                                            _A()
                                        Next
                                    End Sub) With {.IsBackground = True}
                _Watek.SetApartmentState(ApartmentState.STA)
                _Watek.Start()
            End If
        End SyncLock

        Dim _Blad As Exception = Nothing
        Using _Gotowe As New ManualResetEventSlim
            _Kolejka.Add(Sub()
                             Try
                                 _Akcja()
                             Catch ex As Exception
                                 _Blad = ex
                             End Try
                             For Each _Okno In Application.OpenForms.Cast(Of Form).ToList
                                 _Okno.Close()
                             Next
                             _Gotowe.Set()
                         End Sub)
            _Gotowe.Wait()
        End Using
        If _Blad IsNot Nothing Then
            Throw New Exception(_Blad.Message, _Blad)
        End If
    End Sub

    ''' <summary>
    ''' Form1 jak przy starcie programu; parametry wracają do domyślnych, potem _Ustawienia (pary nazwa,
    ''' wartość); katalog plików to katalog testów, a tabela wysłanych dokumentów jest pusta.
    ''' </summary>
    Public Function Otworz_Form1(ByVal ParamArray _Ustawienia As String()) As Form1
        Dim _Forma As New Form1
        For Each _Parametr In MyApp_Par_Dodatkowe
            Rejestr_Zapisz(_Parametr.Nazwa, _Parametr.Domyslna, False)
        Next
        IO.Directory.CreateDirectory(Katalog)
        For Each _Plik In IO.Directory.GetFiles(Katalog)
            IO.File.Delete(_Plik)
        Next
        Rejestr_Zapisz("Katalog plików na dysku", Katalog, False)
        For i As Integer = 0 To _Ustawienia.Length - 1 Step 2
            Rejestr_Zapisz(_Ustawienia(i), _Ustawienia(i + 1), False)
        Next
        Tabela_WykonajPolecenie("delete from JK_XL_VATdoPliku", False, 0)
        _Forma.Show()
        Return _Forma
    End Function

    ''' <summary>
    ''' Klika przycisk; każdy komunikat JK_Komunikat zamyka jego przyciskiem i zwraca jako
    ''' "kolor tła: tekst".
    ''' </summary>
    Public Function Kliknij(ByVal _Przycisk As Button) As List(Of String)
        Dim _Komunikaty As New List(Of String)
        Using _Zegar As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler _Zegar.Tick, Sub()
                                        For Each _Okno In Application.OpenForms.OfType(Of Form_Komunikat).ToList
                                            _Komunikaty.Add(_Okno.BackColor.Name & ": " & _Okno.L_Tekst.Text.Replace(vbCrLf, "|"))
                                            _Okno.B_OK.PerformClick()
                                        Next
                                    End Sub
            _Zegar.Start()
            _Przycisk.PerformClick()
        End Using
        Return _Komunikaty
    End Function

    ''' <summary>
    ''' Wczytuje dokumenty filtrem _Filtr za okres _Od.._Do; zwraca komunikaty.
    ''' </summary>
    Public Function Wczytaj(ByVal _Forma As Form1, ByVal _Filtr As RadioButton, ByVal _Od As Date, ByVal _Do As Date) As List(Of String)
        _Filtr.Checked = True
        _Forma.DTP_Od.Value = _Od
        _Forma.DTP_Do.Value = _Do
        Return Kliknij(_Forma.Button_WczytajDane)
    End Function

    ''' <summary>
    ''' Wiersze ostatniego wczytania (Module_KNT._DataTable). Osobna metoda, bo Module_KNT czyta rejestr
    ''' przy pierwszym użyciu, które musi przyjść po Form1.New.
    ''' </summary>
    Public Function Wczytane_Wiersze() As DataTable
        Return _DataTable
    End Function

    Public Function Dokumenty_W_Siatce(ByVal _Forma As Form1) As String()
        Return _Forma.DGV.Rows.Cast(Of DataGridViewRow).Select(Function(w) w.Cells("DGV_Dokument").Value.ToString).ToArray
    End Function

    Public Function Tekst_Okna_Statusu() As String
        Return Application.OpenForms.OfType(Of Form_Status).Single.RTB_Opis.Text
    End Function

End Module
