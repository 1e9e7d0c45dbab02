''' <summary>
''' Polecenia SQL na połączeniu, które otworzył Ustal_Connection. Błędy trafiają do wywołującego.
''' </summary>
Public Module Module_JK_Tabele

    Friend _Fabryka As DbProviderFactory
    Friend _Polaczenie As DbConnection

    Private Function Polecenie(ByVal _Sql As String) As DbCommand
        Dim _Polecenie As DbCommand = _Fabryka.CreateCommand()
        _Polecenie.Connection = _Polaczenie
        _Polecenie.CommandText = _Sql
        Return _Polecenie
    End Function

    ''' <summary>
    ''' select &lt;pola&gt; from &lt;tabele&gt; [where &lt;warunek&gt;] [order by &lt;sortowanie&gt;]
    ''' </summary>
    Public Function Tabela_Select(ByVal _Pola As String, ByVal _Tabele As String, ByVal _Warunek As String, ByVal _Sortowanie As String,
                                  ByVal _Pokaz_Blad As Boolean, ByVal _Nr_Polaczenia As Integer) As DataTable
        Dim _Sql As String = "select " & _Pola & " from " & _Tabele
        If _Warunek.Trim <> "" Then
            _Sql &= " where " & _Warunek
        End If
        If _Sortowanie.Trim <> "" Then
            _Sql &= " order by " & _Sortowanie
        End If

        Dim _Tabela As New DataTable
        Using _Polecenie As DbCommand = Polecenie(_Sql)
            Using _Czytnik As DbDataReader = _Polecenie.ExecuteReader()
                _Tabela.Load(_Czytnik)
            End Using
        End Using
        Return _Tabela
    End Function

    ''' <summary>
    ''' Wykonuje polecenie; zwraca liczbę zmienionych wierszy. _Wartosci trafiają do parametrów @p0, @p1, ...
    ''' </summary>
    Public Function Tabela_WykonajPolecenie(ByVal _Sql As String, ByVal _Pokaz_Blad As Boolean, ByVal _Nr_Polaczenia As Integer,
                                            ByVal ParamArray _Wartosci() As Object) As Integer
        Using _Polecenie As DbCommand = Polecenie(_Sql)
            For i As Integer = 0 To _Wartosci.Length - 1
                Dim _Parametr As DbParameter = _Polecenie.CreateParameter()
                _Parametr.ParameterName = "@p" & i
                _Parametr.Value = _Wartosci(i)
                _Polecenie.Parameters.Add(_Parametr)
            Next
            Return _Polecenie.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' insert into &lt;tabela&gt; (&lt;pola&gt;) values (&lt;wartosci&gt;); zwraca identyfikator nowego
    ''' wiersza, odczytany jako pierwsza wartość pola _Pole_ID przy malejącym _Pole_Sortowania.
    ''' </summary>
    Public Function Tabela_Insert(ByVal _Tabela As String, ByVal _Pola As String, ByVal _Wartosci As String, ByVal _Pole_ID As String,
                                  ByVal _Pole_Sortowania As String, ByVal _Pokaz_Blad As Boolean, ByVal _Nr_Polaczenia As Integer) As Integer
        Tabela_WykonajPolecenie("insert into " & _Tabela & " (" & _Pola & ") values (" & _Wartosci & ")", _Pokaz_Blad, _Nr_Polaczenia)
        Return Tabela_Select("top 1 " & _Pole_ID, _Tabela, "", _Pole_Sortowania & " desc", _Pokaz_Blad, _Nr_Polaczenia).Rows(0)(0)
    End Function

End Module
