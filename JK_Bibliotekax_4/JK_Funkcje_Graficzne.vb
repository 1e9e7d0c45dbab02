''' <summary>
''' Wygląd formularzy.
''' </summary>
Public Module JK_Funkcje_Graficzne

    ''' <summary>
    ''' Każdy przycisk formularza (także w kontenerach) pod myszą dostaje FlatStyle.Flat, więc widać
    ''' jego FlatAppearance.BorderColor; po wyjściu myszy wraca jego własny styl.
    ''' </summary>
    Public Sub JK_Dodaj_Handler_MouseEnter_Leave(ByVal _Kontrolka As Control)
        For Each _Element As Control In _Kontrolka.Controls
            If TypeOf _Element Is Button Then
                Dim _Przycisk As Button = _Element
                Dim _Styl As FlatStyle = _Przycisk.FlatStyle
                AddHandler _Przycisk.MouseEnter, Sub() _Przycisk.FlatStyle = FlatStyle.Flat
                AddHandler _Przycisk.MouseLeave, Sub() _Przycisk.FlatStyle = _Styl
            End If
            JK_Dodaj_Handler_MouseEnter_Leave(_Element)
        Next
    End Sub

End Module
