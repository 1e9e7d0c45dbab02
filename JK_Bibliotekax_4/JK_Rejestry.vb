''' <summary>
''' Parametry programu w rejestrze, w kluczu Software\&lt;nazwa programu&gt; (HKCU albo HKLM).
''' </summary>
Public Module JK_Rejestry

    ''' <summary>
    ''' True - HKEY_CURRENT_USER, False - HKEY_LOCAL_MACHINE.
    ''' </summary>
    Public JK_Rejestry_CurrentUser As Boolean = False

    ''' <summary>
    ''' Opens or creates Software\&lt;entry assembly name&gt; under HKCU or HKLM, depending on
    ''' JK_Rejestry_CurrentUser. The caller must dispose the key. The fixed name is used when there
    ''' is no entry assembly.
    ''' </summary>
    Private Function Klucz() As RegistryKey
        Dim _Wejscie As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
        Dim _Program As String = If(_Wejscie Is Nothing, "JK_Bibliotekax_4", _Wejscie.GetName().Name)
        Return IIf(JK_Rejestry_CurrentUser, Registry.CurrentUser, Registry.LocalMachine).CreateSubKey("Software\" & _Program)
    End Function

    ''' <summary>
    ''' Wartość zapisana, inaczej domyślna z MyApp_Par_Dodatkowe.AddNew, inaczej "" (nigdy Nothing).
    ''' </summary>
    Public Function Rejestr_Odczytaj(ByVal _Nazwa As String, ByVal _Zaszyfrowane As Boolean) As String
        Using _Klucz As RegistryKey = Klucz()
            ' Any stored value wins over the default, including an empty one: a saved "" is
            ' returned as "", not the registered default.
            Dim _Wartosc As Object = _Klucz.GetValue(_Nazwa)
            If _Wartosc IsNot Nothing Then
                Return _Wartosc.ToString
            End If
        End Using

        Dim _Parametr As Parametr_Dodatkowy = MyApp_Par_Dodatkowe.Znajdz(_Nazwa)
        If _Parametr IsNot Nothing AndAlso _Parametr.Domyslna IsNot Nothing Then
            Return _Parametr.Domyslna
        End If

        Return ""
    End Function

    ''' <summary>
    ''' _Wartosc &amp; "" turns Nothing into "", so a string value is always stored, and the next
    ''' Rejestr_Odczytaj returns it instead of the default.
    ''' </summary>
    Public Sub Rejestr_Zapisz(ByVal _Nazwa As String, ByVal _Wartosc As String, ByVal _Zaszyfrowane As Boolean)
        Using _Klucz As RegistryKey = Klucz()
            _Klucz.SetValue(_Nazwa, _Wartosc & "")
        End Using
    End Sub

End Module
