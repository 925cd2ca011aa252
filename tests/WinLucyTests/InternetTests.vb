' The Internet screens (I1–I7), Wikipedia (C6) and the almanac, through the browser engine
' stand-in (stubs/MonoWebKit) and the stand-in web server of tests/run, which serves each site
' from stubs/webserver/data/<host>/ and stubs/webserver/sites/.
Public Class InternetTests

    Private Shared Function Righe(file As String) As String()
        Return System.IO.File.ReadAllLines(file).Select(Function(r) r.Trim()).Where(Function(r) r <> "").ToArray()
    End Function

    <Fact>
    Public Sub I2_TelevideoLeggeUnaPaginaConLeSottopagineSegueUnLinkESalva()
        Dim u As New Utente(registrato:=True)
        u.Usa("{ESC}", "@Internet", "@Televideo", "101{ENTER}",
              "WebTelevideo>{ALT}", "@Link", "@Treni", "WebTelevideo>{ALT}", "@Documento", "@Salva documento con nome", "treni{ENTER}", "@.txt", "{ENTER}",
              "WebTelevideo>{ALT}", "@Esci", "Form1>{ESC}", "@Esci", "@Esci senza spegnere")
        Dim parlato = u.Parlato()
        Assert.Contains("pagina 101/1", parlato)
        Dim testo = String.Join(" ", Righe(Path.Combine(u.Dati, "Documenti", "treni.txt")))
        Assert.Contains("Garantiti i treni regionali delle fasce pendolari.", testo)
    End Sub

End Class
