''' <summary>
''' Dane podmiotu z rejestru GUS.
''' </summary>
Public Module JK_Struktury

    ''' <summary>
    ''' Every field starts as "", so address parts that are never set read as empty strings, not
    ''' Nothing.
    ''' </summary>
    Public Class Adres
        Public Ulica As String = ""
        Public NrDomu As String = ""
        Public NrLokalu As String = ""
        Public KodPocztowy As String = ""
        Public Miasto As String = ""
    End Class

    Public Class Podmiot
        Public Nip As String = ""
        Public Nazwa1 As String = ""
        Public Nazwa2 As String = ""
        Public Nazwa3 As String = ""
        ''' <summary>
        ''' Each Podmiot creates its own Adres, so JK_GUS can set address fields directly on a new
        ''' Podmiot.
        ''' </summary>
        Public Adres As New Adres
    End Class

End Module
