''' <summary>
''' Okno statusu: lista komunikatów z przebiegu pracy, pokazywana obok okna programu.
''' </summary>
Public Module Module_Form_Status

    Private _Okno As Form_Status
    Private _Ostatni As String = ""

    ''' <summary>
    ''' Dopisuje wiersz do okna statusu i pokazuje je (niemodalnie). Wiersz zaczynający się od "#C"
    ''' jest pokazywany na czerwono, bez tego znacznika.
    ''' </summary>
    Public Sub Form_Status_Dodaj_Opis(ByVal _Opis As String, ByVal _Wyczysc As Boolean, ByVal _Tytul As String)
        Dim _Czerwony As Boolean = _Opis.StartsWith("#C")
        If _Czerwony Then
            _Opis = _Opis.Substring(2)
        End If
        _Ostatni = _Opis

        If _Okno Is Nothing OrElse _Okno.IsDisposed Then
            _Okno = New Form_Status
        End If
        With _Okno.RTB_Opis
            .SelectionStart = .TextLength
            .SelectionColor = IIf(_Czerwony, Color.Red, Color.Black)
            .AppendText(_Opis & vbCrLf)
            .ScrollToCaret()
        End With
        If Not _Okno.Visible Then
            _Okno.Show()
        End If
        oo()
    End Sub

    ''' <summary>
    ''' Ostatni wiersz dodany przez Form_Status_Dodaj_Opis (bez znacznika "#C").
    ''' </summary>
    Public Function Form_Status_Ostatni_Komunikat() As String
        Return _Ostatni
    End Function

End Module

Public Class Form_Status
    Inherits Form

    Public RTB_Opis As New RichTextBox With {.Name = "RTB_Opis", .Dock = DockStyle.Fill, .ReadOnly = True}

    Public Sub New()
        Text = "Status"
        Size = New Size(600, 300)
        ShowInTaskbar = False
        Controls.Add(RTB_Opis)
    End Sub

End Class
