''' <summary>
''' Stan programu wspólny dla formularzy: tryb demo oraz parametry zarejestrowane przez program.
''' </summary>
Public Module JK_Module1

    ''' <summary>
    ''' True, dopóki serwer licencji nie przyzna licencji (Ustal_Connection).
    ''' </summary>
    Public _Czy_Wersja_Demo As Boolean = True

    Public _Wspolpraca_Z_Optima As Boolean = False
    Public _Wspolpraca_Z_Subiekt As Boolean = False
    Public _Sprawdzac_Wersje As Boolean = False

    ''' <summary>
    ''' Parametry programu (AddNew), które lista okno "Parametry programu".
    ''' </summary>
    Public MyApp_Par_Dodatkowe As New Parametry_Dodatkowe

End Module

''' <summary>
''' Jeden parametr programu: nazwa, wartość domyślna, grupa i dozwolone wartości (Nothing - dowolna).
''' </summary>
Public Class Parametr_Dodatkowy
    Public Nazwa As String
    Public Domyslna As String
    Public Grupa As String
    Public Dozwolone As String()
End Class

Public Class Parametry_Dodatkowe
    Inherits List(Of Parametr_Dodatkowy)

    ''' <summary>
    ''' Rejestruje parametr; ponowna rejestracja tej samej nazwy zastępuje poprzednią.
    ''' </summary>
    Public Sub AddNew(ByVal _Nazwa As String, ByVal _Domyslna As String, ByVal _Grupa As String, ByVal _Dozwolone As String())
        RemoveAll(Function(p) p.Nazwa = _Nazwa)
        Add(New Parametr_Dodatkowy With {.Nazwa = _Nazwa, .Domyslna = _Domyslna, .Grupa = _Grupa, .Dozwolone = _Dozwolone})
    End Sub

    Public Function Znajdz(ByVal _Nazwa As String) As Parametr_Dodatkowy
        Return Find(Function(p) p.Nazwa = _Nazwa)
    End Function

End Class
