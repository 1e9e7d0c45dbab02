''' <summary>
''' Start programu: Form1 jak z My.Application, tabela i widoki, siatka, tryb demo.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_tworzy_tabele_i_widoki_i_wiaze_kolumny_siatki()
        NaWatkuOkien(Sub()
                         ' Dropping the table and both views forces the startup below to create
                         ' them again.
                         Dim _Forma As New Form1
                         Tabela_WykonajPolecenie("drop view JK_XL_VATdoPliku_View; drop view JK_XL_VATdoPliku_View2; drop table JK_XL_VATdoPliku", False, 0)
                         _Forma = Otworz_Form1()

                         Assert.Equal(True, _Forma.Tag)
                         Assert.Equal("Import VAT", _Forma.Text)
                         Assert.True(_Forma.SS_Gorny.Visible And _Forma.SS_Dolny.Visible And _Forma.TSL_Status.Visible)
                         ' The table plus its two views gives three sysobjects names with this
                         ' prefix.
                         Assert.Equal(3, Tabela_Select("name", "sysobjects", "name like 'JK_XL_VATdoPliku%'", "", False, 0).Rows.Count)
                         Assert.Equal("Akronim", _Forma.DGV.Columns("DGV_Akronim").DataPropertyName)
                         Assert.Equal("Netto", _Forma.DGV.Columns("DGV_Netto").DataPropertyName)
                         Assert.Equal("VAT", _Forma.DGV.Columns("DGV_VAT").DataPropertyName)
                         Assert.Equal("DataDok", _Forma.DGV.Columns("DGV_DATA").DataPropertyName)
                         ' The account column stays hidden unless account handling is switched on
                         ' in the settings.
                         Assert.False(_Forma.DGV.Columns("DGV_Konto").Visible)
                     End Sub)
    End Sub

End Class
