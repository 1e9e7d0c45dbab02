' Holds import settings as shared module fields and builds the XML fragment that describes one
' contractor. Each setting is read by name through Rejestr_Odczytaj when the module first
' initializes, and most are kept as text with every "." replaced by "#". Odczytaj_Parametry_Kolumn
' reads the same settings again, so it should run after the stored configuration changes and
' before code uses these fields. It also splits the settlement-method mapping text into a list of
' entries. Dodaj_KNT turns one data row into contractor XML and picks the acronym according to the
' NIP flag.
Imports System
Imports System.Reflection
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports JK_Bibliotekax_4.Module_Form_Status
Imports JK_Bibliotekax_4.JK_Rejestry

Module Module_KNT
    Public _DataTable As New System.Data.DataTable
    Public _JPK_ As New System.Collections.Generic.Dictionary(Of String, String)


    ''' <summary>
    ''' True only when the trimmed, upper-cased setting equals "NIP-IE", so a stored " nip-ie " also
    ''' counts. Any other value, including an empty one, makes Dodaj_KNT use the row's acronym.
    ''' </summary>
    Public __dodawac_KNT_po_NIP As Boolean = Rejestr_Odczytaj("Dodawac KNT po NIP-ie czy po Akronimie", Nothing).ToString.Trim.ToUpper = "NIP-IE"

    ''' <summary>
    ''' Each setting here is the stored value as text with every "." turned into "#", so a stored
    ''' "A.B" becomes "A#B". Odczytaj_Parametry_Kolumn overwrites these starting values each time it
    ''' runs.
    ''' </summary>
    Public __JPK_FA As String = Rejestr_Odczytaj("JPK_FA <Tak/Nie>", Nothing).ToString.Replace(".", "#")
    ''' <summary>
    ''' Unlike most fields, this one is only trimmed and keeps its dots. It is not re-read by
    ''' Odczytaj_Parametry_Kolumn, and neither is the NIP flag, so a change to either is seen only
    ''' when the module initializes.
    ''' </summary>
    Public __Sortowanie As String = Rejestr_Odczytaj("Sortowanie dokumentów < KNT+DOK, DOK+KNT, D.OPER+DOK+KNT, D.OPER+KNT+DOK", Nothing).ToString.Trim
    Public __PLATNOSC_VAT_W_PLN As String = Rejestr_Odczytaj("PLATNOSC_VAT_W_PLN", Nothing).ToString.Replace(".", "#")
    Public __Waluta As String = Rejestr_Odczytaj("Waluta", Nothing).ToString.Replace(".", "#")
    Public __Kategoria_P As String = Rejestr_Odczytaj("Kategoria_P", Nothing).ToString.Replace(".", "#")
    Public __Kategoria_K As String = Rejestr_Odczytaj("Kategoria_K", Nothing).ToString.Replace(".", "#")

    Public __Kategoria_P_stala As String = Rejestr_Odczytaj("Kategoria_P_stala", Nothing).ToString.Replace(".", "#")
    Public __Kategoria_K_stala As String = Rejestr_Odczytaj("Kategoria_K_stala", Nothing).ToString.Replace(".", "#")

    Public __Opis As String = Rejestr_Odczytaj("Opis", Nothing).ToString.Replace(".", "#")
    ''' <summary>
    ''' This is fixed text rather than a stored setting: a bracketed SQL expression that calls
    ''' CDN.NumerDokumentu on the TrN_ columns and takes the first row. No reload changes it.
    ''' </summary>
    Public __Numer_Dok As String = "[(select top(1) CDN.NumerDokumentu (TrN_GIDTyp,TrN_SPITyp,TrN_TrNTyp,TrN_TrNNumer,TrN_TrNRok,TrN_TrNSeria,TrN_TrNMiesiac))]"
    Public __Rejestr As String = Rejestr_Odczytaj("Rejestr", Nothing).ToString.Replace(".", "#")

    Public __Inny_kurs_do_księgowania As String = Rejestr_Odczytaj("Inny_kurs_do_księgowania", Nothing).ToString.Replace(".", "#")

    Public __Data_wystawienia As String = Rejestr_Odczytaj("Data_wystawienia", Nothing).ToString.Replace(".", "#")
    Public __Data_sprzedazy As String = Rejestr_Odczytaj("Data_sprzedazy", Nothing).ToString.Replace(".", "#")
    Public __Data_wplywu As String = Rejestr_Odczytaj("Data_wpływu", Nothing).ToString.Replace(".", "#")
    Public __Data_zakupu As String = Rejestr_Odczytaj("Data_zakupu", Nothing).ToString.Replace(".", "#")
    Public __Termin As String = Rejestr_Odczytaj("Termin", Nothing).ToString.Replace(".", "#")
    Public __Korekta As String = Rejestr_Odczytaj("Korekta", Nothing).ToString.Replace(".", "#")
    Public __Korekta_Numer As String = Rejestr_Odczytaj("Korekta_Numer", Nothing).ToString.Replace(".", "#")
    Public __STAWKA_VAT As String = Rejestr_Odczytaj("STAWKA_VAT", Nothing).ToString.Replace(".", "#")

    Public __UWZ_W_PROPORCJI As String = Rejestr_Odczytaj("UWZ_W_PROPORCJI", Nothing).ToString.Replace(".", "#") '--- do używania w Faktury zakupowe...
    Public __ODLICZENIA_VAT As String = Rejestr_Odczytaj("ODLICZENIA_VAT", Nothing).ToString.Replace(".", "#")  '--- do używania w Faktury zakupowe...

    Public __Status_VAT As String = Rejestr_Odczytaj("Status_VAT", Nothing).ToString.Replace(".", "#") '--- do używania w Faktury zakupowe...
    Public __Rodzaj_zakupu As String = Rejestr_Odczytaj("Rodzaj_zakupu", Nothing).ToString.Replace(".", "#") '--- do używania w Faktury zakupowe...

    Public __NETTOWal As String = Rejestr_Odczytaj("NETTOWal", Nothing).ToString.Replace(".", "#")
    Public __NettoSys As String = Rejestr_Odczytaj("NettoSys", Nothing).ToString.Replace(".", "#")
    Public __NettoSysDoVAT As String = Rejestr_Odczytaj("NettoSysDoVAT", Nothing).ToString.Replace(".", "#")

    Public __VATWal As String = Rejestr_Odczytaj("VATWal", Nothing).ToString.Replace(".", "#")
    Public __VATSys As String = Rejestr_Odczytaj("VATSys", Nothing).ToString.Replace(".", "#")
    Public __VATSysDoVAT As String = Rejestr_Odczytaj("VATSysDoVAT", Nothing).ToString.Replace(".", "#")

    Public __Kategoria_POS As String = Rejestr_Odczytaj("Kategoria_POS", Nothing).ToString.Replace(".", "#")
    Public __Kategoria_POS2 As String = Rejestr_Odczytaj("Kategoria_POS2", Nothing).ToString.Replace(".", "#")

    Public __Forma_Platnosci As String = Rejestr_Odczytaj("Forma_Platnosci", Nothing).ToString.Replace(".", "#")

    Public __Sposob_rozliczenia As String = Rejestr_Odczytaj("Sposob_rozliczenia", Nothing).ToString.Replace(".", "#")
    ''' <summary>
    ''' Read without the "." to "#" replacement, so any "#" in the stored text stays an inner
    ''' separator for the split done in Odczytaj_Parametry_Kolumn.
    ''' </summary>
    Public __Sposob_rozliczenia_Mapowanie_Tekst As String = Rejestr_Odczytaj("Sposob_rozliczenia_Mapowanie", Nothing).ToString
    ''' <summary>
    ''' Stays Nothing until Odczytaj_Parametry_Kolumn first splits the mapping text.
    ''' </summary>
    Public __Sposob_rozliczenia_Mapowanie_Wpisy() As String
    ''' <summary>
    ''' Holds one String array per mapping entry. It is filled only by Odczytaj_Parametry_Kolumn, so
    ''' before that call it is an empty list.
    ''' </summary>
    Public __Sposob_rozliczenia_Mapowanie As New ArrayList

    Public __KursL As String = Rejestr_Odczytaj("KursL", Nothing).ToString.Replace(".", "#")
    Public __DataKur As String = Rejestr_Odczytaj("DataKur", Nothing).ToString.Replace(".", "#")

    '======================================================================================================================================
    Public Podmioty
    '======================================================================================================================================


    Public Function Odczytaj_Parametry_Kolumn() As Boolean
        ' Result flag, assigned at the end of the function.
        Dim pom As Boolean = False

        ' Repeats the field initializers above in the same order, so a setting added to the module
        ' must also be added here or it will never refresh.
        __JPK_FA = Rejestr_Odczytaj("JPK_FA <Tak/Nie>", Nothing).ToString.Replace(".", "#")
        __PLATNOSC_VAT_W_PLN = Rejestr_Odczytaj("PLATNOSC_VAT_W_PLN", Nothing).ToString.Replace(".", "#")
        __Waluta = Rejestr_Odczytaj("Waluta", Nothing).ToString.Replace(".", "#")
        __Kategoria_P = Rejestr_Odczytaj("Kategoria_P", Nothing).ToString.Replace(".", "#")
        __Kategoria_K = Rejestr_Odczytaj("Kategoria_K", Nothing).ToString.Replace(".", "#")

        __Kategoria_P_stala = Rejestr_Odczytaj("Kategoria_P_stala", Nothing).ToString.Replace(".", "#")
        __Kategoria_K_stala = Rejestr_Odczytaj("Kategoria_K_stala", Nothing).ToString.Replace(".", "#")

        __Opis = Rejestr_Odczytaj("Opis", Nothing).ToString.Replace(".", "#")
        __Rejestr = Rejestr_Odczytaj("Rejestr", Nothing).ToString.Replace(".", "#")

        __Inny_kurs_do_księgowania = Rejestr_Odczytaj("Inny_kurs_do_księgowania", Nothing).ToString.Replace(".", "#")

        __Data_wystawienia = Rejestr_Odczytaj("Data_wystawienia", Nothing).ToString.Replace(".", "#")
        __Data_sprzedazy = Rejestr_Odczytaj("Data_sprzedazy", Nothing).ToString.Replace(".", "#")
        __Data_wplywu = Rejestr_Odczytaj("Data_wpływu", Nothing).ToString.Replace(".", "#")
        __Data_zakupu = Rejestr_Odczytaj("Data_zakupu", Nothing).ToString.Replace(".", "#")
        __Termin = Rejestr_Odczytaj("Termin", Nothing).ToString.Replace(".", "#")
        __Korekta = Rejestr_Odczytaj("Korekta", Nothing).ToString.Replace(".", "#")
        __Korekta_Numer = Rejestr_Odczytaj("Korekta_Numer", Nothing).ToString.Replace(".", "#")
        __STAWKA_VAT = Rejestr_Odczytaj("STAWKA_VAT", Nothing).ToString.Replace(".", "#")

        __UWZ_W_PROPORCJI = Rejestr_Odczytaj("UWZ_W_PROPORCJI", Nothing).ToString.Replace(".", "#") '--- do używania w Faktury zakupowe...
        __ODLICZENIA_VAT = Rejestr_Odczytaj("ODLICZENIA_VAT", Nothing).ToString.Replace(".", "#")  '--- do używania w Faktury zakupowe...

        __Status_VAT = Rejestr_Odczytaj("Status_VAT", Nothing).ToString.Replace(".", "#") '--- do używania w Faktury zakupowe...
        __Rodzaj_zakupu = Rejestr_Odczytaj("Rodzaj_zakupu", Nothing).ToString.Replace(".", "#") '--- do używania w Faktury zakupowe...

        __NETTOWal = Rejestr_Odczytaj("NETTOWal", Nothing).ToString.Replace(".", "#")
        __NettoSys = Rejestr_Odczytaj("NettoSys", Nothing).ToString.Replace(".", "#")
        __NettoSysDoVAT = Rejestr_Odczytaj("NettoSysDoVAT", Nothing).ToString.Replace(".", "#")

        __VATWal = Rejestr_Odczytaj("VATWal", Nothing).ToString.Replace(".", "#")
        __VATSys = Rejestr_Odczytaj("VATSys", Nothing).ToString.Replace(".", "#")
        __VATSysDoVAT = Rejestr_Odczytaj("VATSysDoVAT", Nothing).ToString.Replace(".", "#")

        __Kategoria_POS = Rejestr_Odczytaj("Kategoria_POS", Nothing).ToString.Replace(".", "#")
        __Kategoria_POS2 = Rejestr_Odczytaj("Kategoria_POS2", Nothing).ToString.Replace(".", "#")

        __Forma_Platnosci = Rejestr_Odczytaj("Forma_Platnosci", Nothing).ToString.Replace(".", "#")

        __Sposob_rozliczenia = Rejestr_Odczytaj("Sposob_rozliczenia", Nothing).ToString.Replace(".", "#")
        __Sposob_rozliczenia_Mapowanie_Tekst = Rejestr_Odczytaj("Sposob_rozliczenia_Mapowanie", Nothing).ToString
        ' A new list replaces the old one before refilling, so repeated calls do not pile up
        ' duplicate mapping entries.
        __Sposob_rozliczenia_Mapowanie = New ArrayList '---- wczytywane ponizej

        Try
            '---- wczytywane ponizej
            __Sposob_rozliczenia_Mapowanie_Wpisy = __Sposob_rozliczenia_Mapowanie_Tekst.Split(";")
            For Each _W1 As String In __Sposob_rozliczenia_Mapowanie_Wpisy
                __Sposob_rozliczenia_Mapowanie.Add(_W1.Split("#"))
            Next
        Catch ex As Exception
            ' A failed split writes the exception message to the status form, and the function
            ' then goes on to read the exchange-rate settings.
            Form_Status_Dodaj_Opis("#CBłąd w zapisie konfiguracji pola: Sposob_rozliczenia_Mapowanie; " & ex.Message, False, "")
            pom = False
        End Try

        ' These two are read after the mapping block, so an error while splitting does not stop
        ' them from refreshing.
        __KursL = Rejestr_Odczytaj("KursL", Nothing).ToString.Replace(".", "#")
        __DataKur = Rejestr_Odczytaj("DataKur", Nothing).ToString.Replace(".", "#")


        pom = True
        Return pom
    End Function

    ''' <summary>
    ''' Builds the contractor elements by string concatenation. The row must have the columns Nip,
    ''' Akronim, Nazwa1, Nazwa2, Nazwa3, Ulica, KodP, Miasto and Kraj. The result is a sequence of
    ''' sibling elements with no enclosing root, so the caller has to place it inside its own
    ''' element.
    ''' </summary>
    Public Function Dodaj_KNT(pom_tab_TraNag_row As DataRow) As String

        Dim _Nip As String
        Dim pom_XML As String = ""

        ' Whether the row has a NIP decides both which acronym is used and the Finalny value.
        _Nip = pom_tab_TraNag_row("Nip")
        If _Nip <> "" Then
            ' IIf evaluates both arguments, so the row's Akronim is read even when the NIP wins.
            ' With NIP "1234567890" and the flag set, the output is
            ' <Akronim>1234567890</Akronim><NipE>1234567890</NipE><Finalny>0</Finalny>.
            pom_XML += "<Akronim>" & IIf(__dodawac_KNT_po_NIP, _Nip, pom_tab_TraNag_row("Akronim")) & "</Akronim>"
            pom_XML += "<NipE>" & _Nip & "</NipE>"
            pom_XML += "<Finalny>" & 0 & "</Finalny>"
        Else
            ' With no NIP, the row's acronym is always used, NipE is left out and Finalny is 1.
            pom_XML += "<Akronim>" & pom_tab_TraNag_row("Akronim") & "</Akronim>"
            pom_XML += "<Finalny>" & 1 & "</Finalny>"
        End If

        ' The name, street and city values are wrapped in CDATA, so characters such as "&" or "<"
        ' in them do not break the XML. The acronym, NIP, postal code and country are inserted as
        ' they are.
        pom_XML += "<Nazwa1><![CDATA[" & pom_tab_TraNag_row("Nazwa1") & "]]></Nazwa1>"
        pom_XML += "<Nazwa2><![CDATA[" & pom_tab_TraNag_row("Nazwa2") & "]]></Nazwa2>"
        pom_XML += "<Nazwa3><![CDATA[" & pom_tab_TraNag_row("Nazwa3") & "]]></Nazwa3>"
        ' The Adres element opens here together with Ulica and is closed after Kraj, so these four
        ' lines must stay together and in this order.
        pom_XML += "<Adres><Ulica><![CDATA[" & pom_tab_TraNag_row("Ulica") & "]]></Ulica>"
        ' KodP goes into KodPocztowyZKreska unchanged, so its format is whatever the row holds.
        pom_XML += "<KodPocztowyZKreska>" & pom_tab_TraNag_row("KodP") & "</KodPocztowyZKreska>"
        pom_XML += "<Miasto><![CDATA[" & pom_tab_TraNag_row("Miasto") & "]]></Miasto>"
        pom_XML += "<Kraj>" & pom_tab_TraNag_row("Kraj") & "</Kraj>" & "</Adres>"

        ' Returns only the accumulated text. Nothing here checks that the values are present or
        ' that the XML is well formed.
        Return pom_XML

    End Function


End Module
