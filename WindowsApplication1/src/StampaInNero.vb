Imports System.Drawing.Printing

''' <summary>
''' Stampa in nero (su carta, a caratteri) del testo dell'editor e dei visualizzatori: scelta
''' della dimensione del carattere e della stampante, poi stampa con PrintDocument.
''' </summary>
Module StampaInNero

    ''' <summary>
    ''' Dimensioni in punti proposte per la stampa.
    ''' </summary>
    Private ReadOnly ElencoDimensioniStampaInNero() As String = {"8", "9", "10", "11", "12", "14", "16", "18", "20", "24", "28", "36", "48", "72"}

    Private sTestoDaStampare As String = ""
    Private fontStampa As Font = Nothing

    Public Function GetListOfInstalledPrinters() As String()
        Dim elenco As New List(Of String)
        Try
            For Each sStampante As String In PrinterSettings.InstalledPrinters
                elenco.Add(sStampante)
            Next
        Catch ex As Exception
            Log("GetListOfInstalledPrinters: " & ex.Message)
        End Try
        Return elenco.ToArray()
    End Function

    ''' <summary>
    ''' Chiede la dimensione del carattere, proponendo giFontSizeStampaInNero. -1 se annullato.
    ''' </summary>
    Public Function SelezionaDimensioneFontPerStampaInNero() As Integer
        Dim oSelezionaStringaInLista As SelezionaStringaInLista = New SelezionaStringaInLista
        oSelezionaStringaInLista.sLabel = gsmsg_SelezionaDimensioneCarattere

        Dim cc As Integer = 0, iSel As Integer = 0
        For Each ss As String In ElencoDimensioniStampaInNero
            ReDim Preserve oSelezionaStringaInLista.stringhe(cc)
            oSelezionaStringaInLista.stringhe(cc) = ss
            ' With no saved size, 10 points is preselected.
            If ss = CStr(If(giFontSizeStampaInNero > 0, giFontSizeStampaInNero, 10)) Then
                iSel = cc
            End If
            cc += 1
        Next
        oSelezionaStringaInLista.iElemToSelect = iSel

        oSelezionaStringaInLista.ShowDialog()

        If oSelezionaStringaInLista.escape = True Then
            Return -1
        End If
        Dim n As Integer
        If Integer.TryParse(oSelezionaStringaInLista.sResult, n) Then Return n
        Return -1
    End Function

    ''' <summary>
    ''' Chiede la stampante, proponendo gsNomeStampanteInNero. "" se annullato o se non ci sono
    ''' stampanti.
    ''' </summary>
    Public Function SelezionaStampanteInNero() As String
        Dim nomiStampantiPresentiNelPC() As String = GetListOfInstalledPrinters()
        If nomiStampantiPresentiNelPC.Length = 0 Then
            Dim msg As New Messaggio
            msg.sLabel = "Nessuna stampante installata." & gsMsg_SpazioPremiInvio
            msg.ShowDialog()
            Return ""
        End If

        Dim oSelezionaStringaInLista As SelezionaStringaInLista = New SelezionaStringaInLista
        oSelezionaStringaInLista.sLabel = gsMsg_StampaInNeroSelezionaStampante

        Dim cc As Integer = 0, iSel As Integer = 0
        For Each ss As String In nomiStampantiPresentiNelPC
            ReDim Preserve oSelezionaStringaInLista.stringhe(cc)
            oSelezionaStringaInLista.stringhe(cc) = ss
            If gsNomeStampanteInNero = ss Then
                iSel = cc
            End If
            cc += 1
        Next
        oSelezionaStringaInLista.iElemToSelect = iSel

        oSelezionaStringaInLista.ShowDialog()

        If oSelezionaStringaInLista.escape = True Then
            Return ""
        End If
        Return oSelezionaStringaInLista.sResult
    End Function

    ''' <summary>
    ''' Stampa sTesto su sNomeStampante in Arial di giFontSizeStampaInNero punti. iCopie 0 o -1
    ''' (non indicato) stampa una copia. False se la stampante non esiste o la stampa fallisce.
    ''' </summary>
    Public Function StampaTestoInNero(ByVal sNomeStampante As String, ByVal sTesto As String, ByVal iCopie As Integer) As Boolean
        Dim documento As New PrintDocument
        Try
            documento.PrinterSettings.PrinterName = sNomeStampante
            If Not documento.PrinterSettings.IsValid Then Return False
            If iCopie > 1 Then documento.PrinterSettings.Copies = CShort(Math.Min(iCopie, Short.MaxValue))
            documento.DocumentName = "WinLucy"

            sTestoDaStampare = If(sTesto, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf)
            fontStampa = New Font("Arial", CSng(If(giFontSizeStampaInNero > 0, giFontSizeStampaInNero, 10)), FontStyle.Regular, GraphicsUnit.Point)
            AddHandler documento.PrintPage, AddressOf StampaPagina
            documento.Print()
            Return True
        Catch ex As Exception
            Log("StampaTestoInNero: " & ex.Message)
            Return False
        Finally
            RemoveHandler documento.PrintPage, AddressOf StampaPagina
            If fontStampa IsNot Nothing Then fontStampa.Dispose()
            fontStampa = Nothing
            documento.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Riempie la pagina con quanto entra del testo rimasto e chiede un'altra pagina finché ne
    ''' resta.
    ''' </summary>
    Private Sub StampaPagina(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim formato As New StringFormat(StringFormat.GenericTypographic)
        formato.Trimming = StringTrimming.Word
        Dim area As RectangleF = e.MarginBounds
        ' An area height that is a whole number of lines keeps the last line from being cut.
        Dim altezzaRiga As Single = fontStampa.GetHeight(e.Graphics)
        If altezzaRiga > 0 Then area.Height = CSng(Math.Floor(area.Height / altezzaRiga) * altezzaRiga)

        Dim caratteri As Integer = 0, righe As Integer = 0
        e.Graphics.MeasureString(sTestoDaStampare, fontStampa, area.Size, formato, caratteri, righe)
        If caratteri <= 0 Then caratteri = sTestoDaStampare.Length
        e.Graphics.DrawString(sTestoDaStampare.Substring(0, caratteri), fontStampa, Brushes.Black, area, formato)
        sTestoDaStampare = sTestoDaStampare.Substring(caratteri)
        e.HasMorePages = sTestoDaStampare.Length > 0
        formato.Dispose()
    End Sub

End Module
