' Zastępczy serwer (stand-in) na 127.0.0.1 w miejscu dwóch usług, których tu nie ma:
' - usługi rejestru GUS (SOAP 1.2, /gus): Zaloguj daje nowy identyfikator sesji, DaneSzukajPodmioty
'   (tylko ze znanym "sid" w nagłówku HTTP) odpowiada danymi z pliku podmioty.xml;
' - serwera licencji (/licencja): zawsze odmawia.
' Port z argumentu albo z App.config (Port).

Module Serwer

    Private ReadOnly _Sesje As New HashSet(Of String)
    Private _Podmioty As XElement

    Sub Main(ByVal args As String())
        Dim _Port As String = If(args.Length > 0, args(0), ConfigurationManager.AppSettings("Port"))
        _Podmioty = XElement.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "podmioty.xml"))

        Dim _Sluchacz As New HttpListener
        _Sluchacz.Prefixes.Add("http://127.0.0.1:" & _Port & "/")
        _Sluchacz.Start()
        Console.WriteLine("Serwer zastępczy GUS i licencji: http://127.0.0.1:" & _Port & "/")

        Do
            Dim _Kontekst As HttpListenerContext = _Sluchacz.GetContext()
            Try
                Obsluz(_Kontekst)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                _Kontekst.Response.StatusCode = 500
                _Kontekst.Response.Close()
            End Try
        Loop
    End Sub

    Private Sub Obsluz(ByVal _Kontekst As HttpListenerContext)
        Dim _Tresc As String
        Using _Czytnik As New IO.StreamReader(_Kontekst.Request.InputStream, Text.Encoding.UTF8)
            _Tresc = _Czytnik.ReadToEnd()
        End Using

        Dim _Odpowiedz As String
        Dim _Typ As String = "text/plain; charset=utf-8"
        If _Kontekst.Request.Url.AbsolutePath.TrimEnd("/"c) = "/gus" Then
            _Odpowiedz = Gus(_Tresc, _Kontekst.Request.Headers("sid") & "")
            _Typ = "application/soap+xml; charset=utf-8"
        Else
            _Odpowiedz = "ODMOWA"
        End If

        Dim _Bajty As Byte() = Text.Encoding.UTF8.GetBytes(_Odpowiedz)
        _Kontekst.Response.ContentType = _Typ
        _Kontekst.Response.ContentLength64 = _Bajty.Length
        _Kontekst.Response.OutputStream.Write(_Bajty, 0, _Bajty.Length)
        _Kontekst.Response.Close()
    End Sub

    Private Function Gus(ByVal _Tresc As String, ByVal _Sid As String) As String
        Dim _Cialo As XElement = XDocument.Parse(_Tresc).Descendants().First(Function(x) x.Name.LocalName = "Body").Elements().First()
        Dim _Akcja As String = _Cialo.Name.LocalName
        Dim _Wynik As String = ""

        If _Akcja = "Zaloguj" Then
            _Wynik = Guid.NewGuid().ToString("N").Substring(0, 20)
            _Sesje.Add(_Wynik)
        ElseIf _Akcja = "DaneSzukajPodmioty" AndAlso _Sesje.Contains(_Sid) Then
            Dim _Nipy As String() = _Cialo.Descendants().First(Function(x) x.Name.LocalName = "Nipy").Value.Split(","c).
                Select(Function(n) n.Replace("-", "").Replace(" ", "").Trim).ToArray
            Dim _Znalezione = _Podmioty.Elements("dane").Where(Function(d) _Nipy.Contains(d.Element("Nip").Value))
            _Wynik = New XElement("root", _Znalezione).ToString(SaveOptions.DisableFormatting)
        End If

        Dim s As XNamespace = "http://www.w3.org/2003/05/soap-envelope"
        Dim u As XNamespace = "http://CIS/BIR/PUBL/2014/07"
        ' This stub replies with a bare SOAP envelope and never reads the WS-Addressing header.
        ' The real GUS service may return its reply in MIME parts, which is why Wywolaj cuts the
        ' envelope out of the response.
        Return New XElement(s + "Envelope", New XAttribute(XNamespace.Xmlns + "s", s.NamespaceName),
                            New XElement(s + "Body", New XElement(u + (_Akcja & "Response"), New XElement(u + (_Akcja & "Result"), _Wynik)))).ToString(SaveOptions.DisableFormatting)
    End Function

End Module
