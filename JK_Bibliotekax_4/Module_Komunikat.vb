''' <summary>
''' Okno komunikatu programu.
''' </summary>
Public Module Module_Komunikat

    ''' <summary>
    ''' Only Zielony_0 and Zolty_0 get their own colours in JK_Komunikat. Czerwony_0 and any other
    ''' value fall through to Salmon.
    ''' </summary>
    Public Enum _Tlo
        Zielony_0
        Zolty_0
        Czerwony_0
    End Enum

    Public Enum _Ikona
        Pytanie_0
        Błąd_0
    End Enum

    Public Enum _Button_Ikona
        Brak
        OK
    End Enum

    ''' <summary>
    ''' Pokazuje modalny komunikat: tło według _Tlo, ikona, tytuł i tekst, w którym "|" zaczyna nowy
    ''' wiersz, oraz przycisk (tekst albo nazwa jego ikony), który zwraca _Wynik. Pozostałe
    ''' przyciski są podawane z ikoną Brak, więc się nie pokazują.
    ''' </summary>
    Public Function JK_Komunikat(ByVal _Tlo_Okna As _Tlo, ByVal _Ikona_Okna As _Ikona, ByVal _Tytul As String, ByVal _Tekst As String,
                                 ByVal _Przycisk1_Tekst As String, ByVal _Przycisk1_Ikona As _Button_Ikona,
                                 ByVal _Przycisk2_Tekst As String, ByVal _Przycisk2_Ikona As _Button_Ikona,
                                 ByVal _Zawsze_Na_Wierzchu As Boolean, ByVal _Czas_Zamkniecia As Integer, ByVal _Wynik As DialogResult,
                                 ByVal _Szerokosc As Integer, ByVal _Przycisk3_Tekst As String, ByVal _Przycisk3_Ikona As _Button_Ikona) As DialogResult

        ' Using disposes the form once ShowDialog returns, so the caller gets the result only from
        ' ShowDialog's return value.
        Using _Okno As New Form_Komunikat
            _Okno.Text = _Tytul
            _Okno.TopMost = _Zawsze_Na_Wierzchu
            Select Case _Tlo_Okna
                Case _Tlo.Zielony_0
                    _Okno.BackColor = Color.PaleGreen
                Case _Tlo.Zolty_0
                    _Okno.BackColor = Color.Yellow
                Case Else
                    _Okno.BackColor = Color.Salmon
            End Select
            ' Any icon other than Błąd_0 shows the system question icon.
            _Okno.PB_Ikona.Image = IIf(_Ikona_Okna = _Ikona.Błąd_0, SystemIcons.Error, SystemIcons.Question).ToBitmap
            ' Each "|" becomes a line break. For example, "Brak połączenia z bazą danych!||" &
            ' message gives the first line, a blank line, and then the message.
            _Okno.L_Tekst.Text = _Tekst.Replace("|", vbCrLf)
            ' An empty caption falls back to the enum name, so _Button_Ikona.OK with "" gives the
            ' caption "OK".
            _Okno.B_OK.Text = IIf(_Przycisk1_Tekst <> "", _Przycisk1_Tekst, _Przycisk1_Ikona.ToString)
            ' Clicking B_OK, or pressing Enter via AcceptButton, closes the dialog with _Wynik as
            ' its result. Closing from the title bar gives Cancel.
            _Okno.B_OK.DialogResult = _Wynik
            Return _Okno.ShowDialog()
        End Using

    End Function

End Module

''' <summary>
''' A fixed-size dialog with no minimize or maximize box; JK_Komunikat fills in its public controls
''' before showing it.
''' </summary>
Public Class Form_Komunikat
    Inherits Form

    Public PB_Ikona As New PictureBox With {.Name = "PB_Ikona", .Dock = DockStyle.Left, .Width = 48, .SizeMode = PictureBoxSizeMode.CenterImage}
    Public L_Tekst As New Label With {.Name = "L_Tekst", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
    Public B_OK As New Button With {.Name = "B_OK", .Dock = DockStyle.Bottom, .Height = 30}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        Size = New Size(460, 240)
        ' Docking is laid out from the last-added control back, so B_OK takes the bottom strip,
        ' PB_Ikona the left edge, and L_Tekst fills the rest.
        Controls.Add(L_Tekst)
        Controls.Add(PB_Ikona)
        Controls.Add(B_OK)
        AcceptButton = B_OK
    End Sub

End Class
