''' <summary>
''' Formularz bazowy programów: pasek górny z menu "Opcje" (_Form_Opcje) i pasek dolny z TSL_Status.
''' </summary>
Public Class Form_Pusta
    Inherits Form

    Public WithEvents SS_Gorny As New StatusStrip With {.Name = "SS_Gorny", .Dock = DockStyle.Top, .SizingGrip = False}
    Public WithEvents SS_Dolny As New StatusStrip With {.Name = "SS_Dolny", .Dock = DockStyle.Bottom}
    Public WithEvents TSL_Status As New ToolStripStatusLabel With {.Name = "TSL_Status", .Spring = True}
    ''' <summary>
    ''' This menu also becomes TSDDB_Opcje's drop-down in the constructor, so items added to it
    ''' appear under "Opcje" in the top strip.
    ''' </summary>
    Public WithEvents _Form_Opcje As New ContextMenuStrip With {.Name = "_Form_Opcje"}
    Public WithEvents TSDDB_Opcje As New ToolStripDropDownButton("Opcje") With {.Name = "TSDDB_Opcje"}
    Public WithEvents TSMI_Parametry As New ToolStripMenuItem("Parametry programu") With {.Name = "TSMI_Parametry"}

    Public Sub New()
        _Form_Opcje.Items.Add(TSMI_Parametry)
        TSDDB_Opcje.DropDown = _Form_Opcje
        SS_Gorny.Items.Add(TSDDB_Opcje)
        SS_Dolny.Items.Add(TSL_Status)
        Controls.Add(SS_Gorny)
        Controls.Add(SS_Dolny)
    End Sub

    ''' <summary>
    ''' The dialog is modal, owned by this form, and disposed by Using when it closes. Saving
    ''' happens in the dialog's own button handler, so nothing is read back here.
    ''' </summary>
    Private Sub TSMI_Parametry_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Parametry.Click
        Using _Okno As New Form_Parametry
            _Okno.ShowDialog(Me)
        End Using
    End Sub

End Class
