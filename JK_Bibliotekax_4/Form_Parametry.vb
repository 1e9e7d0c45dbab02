''' <summary>
''' Okno "Parametry programu": parametry z MyApp_Par_Dodatkowe według grup, z bieżącą wartością
''' (lista wyboru, gdy podano dozwolone wartości). "Zapisz" zapisuje je przez Rejestr_Zapisz.
''' </summary>
Public Class Form_Parametry
    Inherits Form

    Public WithEvents B_Zapisz As New Button With {.Name = "B_Zapisz", .Text = "Zapisz", .DialogResult = DialogResult.OK}
    ''' <summary>
    ''' Maps each parameter name to its input field. The constructor fills it and B_Zapisz_Click
    ''' reads it, so only fields listed here get saved. AddNew removes duplicate names, so each name
    ''' has exactly one field.
    ''' </summary>
    Private _Pola As New Dictionary(Of String, Control)

    Public Sub New()
        Text = "Parametry programu"
        Size = New Size(700, 600)
        StartPosition = FormStartPosition.CenterParent

        Dim _Lista As New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .ColumnCount = 2}
        _Lista.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        _Lista.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))

        ' GroupBy keeps the order in which each group first appears in MyApp_Par_Dodatkowe. Each
        ' group gets a bold header spanning both columns, followed by label and field pairs that
        ' fill the two 50% columns row by row.
        For Each _Grupa In MyApp_Par_Dodatkowe.GroupBy(Function(p) p.Grupa)
            Dim _Naglowek As New Label With {.Text = _Grupa.Key, .AutoSize = True, .Font = New Font(Font, FontStyle.Bold)}
            _Lista.Controls.Add(_Naglowek)
            _Lista.SetColumnSpan(_Naglowek, 2)

            For Each _Parametr In _Grupa
                Dim _Pole As Control
                ' Rejestr_Odczytaj gives the saved value, else the registered default, else "". It
                ' never returns Nothing, so the Trim and ToUpper calls below always have a string.
                Dim _Wartosc As String = Rejestr_Odczytaj(_Parametr.Nazwa, False)
                If _Parametr.Dozwolone IsNot Nothing Then
                    Dim _Wybor As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
                    _Wybor.Items.AddRange(_Parametr.Dozwolone)
                    ' The match ignores case, so a stored "tak" selects "Tak". If no allowed value
                    ' matches, nothing is selected, the list's Text is "", and saving writes "".
                    _Wybor.SelectedItem = _Parametr.Dozwolone.FirstOrDefault(Function(w) w.ToUpper = _Wartosc.Trim.ToUpper)
                    _Pole = _Wybor
                Else
                    _Pole = New TextBox With {.Text = _Wartosc}
                End If
                ' Naming the field after its parameter lets Controls.Find locate it by parameter
                ' name, as the tests do.
                _Pole.Name = _Parametr.Nazwa
                ' Zakotwiczone, nie Dock = Fill: Mono liczy wysokość przewijania bez pól z Dock = Fill,
                ' więc ostatni parametr zostawał pod przyciskiem "Zapisz".
                _Pole.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                _Pola(_Parametr.Nazwa) = _Pole
                _Lista.Controls.Add(New Label With {.Text = _Parametr.Nazwa, .AutoSize = True})
                _Lista.Controls.Add(_Pole)
            Next
        Next

        B_Zapisz.Dock = DockStyle.Bottom
        Controls.Add(_Lista)
        Controls.Add(B_Zapisz)
    End Sub

    Private Sub B_Zapisz_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_Zapisz.Click
        ' Every field is written back, changed or not, so a default that was never saved is stored
        ' on the first save. The dialog closes only after this handler runs, because the button's
        ' DialogResult is OK.
        For Each _Pole In _Pola
            Rejestr_Zapisz(_Pole.Key, _Pole.Value.Text, False)
        Next
    End Sub

End Class
