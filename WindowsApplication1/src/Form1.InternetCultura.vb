' Launches the main form's Internet, culture, game and tool features, one modal dialog per
' feature, and fills ListBox2 with the culture, games or tools submenu. The Internet launchers
' share one flow: set inApp, test ConnectedToInternet and show gsMsg_InternetKO when offline,
' otherwise create an empty first-access marker file if it is missing and show the feature's
' dialog, then run any cleanup and call EsciDaApp. The Enter handlers rely on ListBox2 having been
' filled by the matching Open handler, because they map its selected index straight into
' menuCultura, menuGiochi or menuStrumenti. A few entries skip the connectivity check or the inApp
' and EsciDaApp pairing, as noted at each.
Imports WindowsApplication1.Winlucy.GUI
Imports System.Net
Imports System.IO
Imports System.Windows.Forms
Imports WindowsApplication1.Winlucy.Games

Partial Public Class Form1
    Inherits WinlucyForm

    ''' <summary>
    ''' Shows WebTelevideo only when online and writes no first-access marker. EsciDaApp follows on
    ''' both branches, so it always pairs with the inApp flag set at the start.
    ''' </summary>
    Private Sub OpenTelevideo()

        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else
            Dim myWebTelevideo As New WebTelevideo
            myWebTelevideo.ShowDialog()
        End If
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Follows the common Internet flow with the shared NOMEFILE_PRIMO_ACCESSO_INTERNET marker and
    ''' the OrarioFerroviario dialog.
    ''' </summary>
    Private Sub OpenOrarioTreni()

        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else
            Try
                ' File.Create returns an open stream, so Close releases the handle; the file stays
                ' empty and only its existence matters. The empty Catch swallows IO or permission
                ' errors, so a failed marker never blocks the dialog below. The marker is written
                ' only on the online path.
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_INTERNET) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_INTERNET).Close()
                End If
            Catch ex As Exception
            End Try
            Dim myOrarioFerroviario As New Winlucy.Dialogs.OrarioFerroviario
            myOrarioFerroviario.ShowDialog()
        End If
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Same flow as OpenOrarioTreni, with the shared Internet marker and the WebGiornaliCorriere
    ''' dialog.
    ''' </summary>
    Private Sub OpenIlCorriere()
        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else
            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_INTERNET) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_INTERNET).Close()
                End If
            Catch ex As Exception
            End Try
            Dim myWebGiornaliCorriere As New WebGiornaliCorriere
            myWebGiornaliCorriere.ShowDialog()
        End If
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Clears temporary Internet files before the Meteo dialog opens and again after it closes.
    ''' </summary>
    Private Sub OpenIlMeteo()
        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else

            DeleteTemporaryInternetFiles()

            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_INTERNET) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_INTERNET).Close()
                End If
            Catch ex As Exception
            End Try
            Dim myMeteo As New Winlucy.Dialogs.Meteo
            myMeteo.ShowDialog()
        End If
        ' This call sits after the End If, so it also runs when only the offline message was
        ' shown.
        DeleteTemporaryInternetFiles()

        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Mirrors OpenIlMeteo: temporary Internet files are cleared before and after the dialog, and
    ''' the trailing cleanup also runs on the offline path.
    ''' </summary>
    Private Sub OpenBorsaFinanza()
        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else

            DeleteTemporaryInternetFiles()

            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_INTERNET) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_INTERNET).Close()
                End If
            Catch ex As Exception
            End Try
            Dim myBorsaFinanza As New BorsaFinanza
            myBorsaFinanza.ShowDialog()
        End If
        DeleteTemporaryInternetFiles()

        EsciDaApp()
    End Sub

    ''' <summary>
    ''' Same online check and shared Internet marker as OpenOrarioTreni, then the WebPagineBianche
    ''' dialog.
    ''' </summary>
    Private Sub OpenPagineBianche()

        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else
            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_INTERNET) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_INTERNET).Close()
                End If
            Catch ex As Exception
            End Try
            Dim myPagineBianche As New WebPagineBianche
            myPagineBianche.ShowDialog()
        End If
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Uses a marker file and a cleanup routine of its own rather than the shared Internet ones.
    ''' </summary>
    Private Sub OpenIlGazzettino()
        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else
            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_GAZZETTINO) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_GAZZETTINO).Close()
                End If
            Catch ex As Exception
            End Try
            Dim myGazzettino As New WebIlGazzettino
            myGazzettino.ShowDialog()
        End If

        ' Runs after the End If, so the cleanup also happens when the user was offline.
        DeleteTemporaryGazzettinoFiles()

        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Uses its own marker file and runs no cleanup after the dialog.
    ''' </summary>
    Private Sub OpenIlMessaggero()
        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else
            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_MESSAGGERO) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_MESSAGGERO).Close()
                End If
            Catch ex As Exception
            End Try
            Dim myMessaggero As New WebIlMessaggero
            myMessaggero.ShowDialog()
        End If
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Uses its own marker file and runs no cleanup after the dialog.
    ''' </summary>
    Private Sub OpenIlMattino()

        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else
            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_MATTINO) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_MATTINO).Close()
                End If
            Catch ex As Exception
            End Try
            Dim myMattino As New WebIlMattino
            myMattino.ShowDialog()
        End If
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Uses its own marker file and runs no cleanup after the dialog.
    ''' </summary>
    Private Sub OpenIlCorriereAdriatico()

        inApp = True

        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else

            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_CORRIERE_ADRIATICO) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_CORRIERE_ADRIATICO).Close()
                End If
            Catch ex As Exception
            End Try
            Dim myCorriereAdriatico As New WebIlCorriereAdriatico
            myCorriereAdriatico.ShowDialog()
        End If
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Uses its own marker file. DeleteTemporaryLAdigeFiles runs after the End If, so it runs on
    ''' the offline path too.
    ''' </summary>
    Private Sub OpenAdige()

        inApp = True

        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else

            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_LADIGE) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_LADIGE).Close()
                End If
            Catch ex As Exception
            End Try

            Dim myWebLAdige As New WebLAdige
            myWebLAdige.ShowDialog()
        End If
        DeleteTemporaryLAdigeFiles()
        EsciDaApp()

    End Sub

    Private Sub OpenFondazioneGuderzo()

        inApp = True

        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else

            Try
                ' This uses the La Stampa marker and cleanup, which are shared with Lega Filo,
                ' Biblioteca Don Soltenix and La Stampa itself.
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_LASTAMPA) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_LASTAMPA).Close()
                End If
            Catch ex As Exception
            End Try

            ' The WebPeriodiciTORVEVO dialog class serves more than one entry; only the
            ' PAPER_PROVIDERS value passed to its constructor differs (LEGA_FILO in OpenLegaFilo).
            Dim myWebFondazioneGuderzo As New WebPeriodiciTORVEVO(TalteVan.TORVEVOPapersClient.PAPER_PROVIDERS.FONDAZIONE_GUDERZO)
            myWebFondazioneGuderzo.ShowDialog()
        End If
        DeleteTemporaryLaStampaFiles()
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Identical to OpenFondazioneGuderzo except for the provider value passed to
    ''' WebPeriodiciTORVEVO.
    ''' </summary>
    Private Sub OpenLegaFilo()

        inApp = True

        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else

            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_LASTAMPA) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_LASTAMPA).Close()
                End If
            Catch ex As Exception
            End Try

            Dim myWebLegaFilo As New WebPeriodiciTORVEVO(TalteVan.TORVEVOPapersClient.PAPER_PROVIDERS.LEGA_FILO)
            myWebLegaFilo.ShowDialog()
        End If
        DeleteTemporaryLaStampaFiles()
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Same marker and trailing cleanup as the two WebPeriodiciTORVEVO entries, but shows the
    ''' WebLaStampa dialog.
    ''' </summary>
    Private Sub OpenLaStampa()

        inApp = True

        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else

            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_LASTAMPA) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_LASTAMPA).Close()
                End If
            Catch ex As Exception
            End Try

            Dim myLaStampa As New WebLaStampa
            myLaStampa.ShowDialog()
        End If
        DeleteTemporaryLaStampaFiles()
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Opens the free browser when online; it writes no marker file and runs no cleanup.
    ''' </summary>
    Private Sub OpenWebBrowser()

        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else

            Dim myNavigatore As New WebBrowserFree
            myNavigatore.ShowDialog()
        End If
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' When online, hands off to GoogleMaps.CalcolaPercorso instead of showing a dialog from this
    ''' form, after writing its own route marker.
    ''' </summary>
    Private Sub OpenMappeStradali()

        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else

            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_CALCOLOPERCORSO) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_CALCOLOPERCORSO).Close()
                End If
            Catch ex As Exception
            End Try

            GoogleMaps.CalcolaPercorso()
        End If

        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Fills ListBox2 with the menuCultura names in list order; that order lets EnterCultura turn
    ''' the selected index back into the matching menu item. ListBox2 is shared with the games and
    ''' tools submenus, so its contents belong to whichever Open method ran last.
    ''' </summary>
    Private Sub OpenCultura()
        ListBox2.Items.Clear()
        For Each item As WinlucyMenuItem In menuCultura
            ListBox2.Items.Add(item.Name)
        Next
        ListBox2Focus()
    End Sub

    Private Sub EnterCultura()
        ' With no selection there is nothing to open.
        If ListBox2.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Try
            ' Selected index 2 invokes menuCultura(2).Open. Any exception from the lookup or from
            ' the invoked launcher is swallowed by the empty Catch, so the main form keeps
            ' running.
            menuCultura(ListBox2.SelectedIndex).Open.Invoke()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Runs without any connectivity check and writes its marker unconditionally. A VisualizzaTesto
    ''' introduction for the "Vocabolario Treccani" resource comes first.
    ''' </summary>
    Private Sub OpenVocabolarioTreccani()

        inApp = True
        Try
            If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_TRECCANI) Then
                System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_TRECCANI).Close()
            End If
        Catch ex As Exception
        End Try

        Dim myVisualizzaTesto As New VisualizzaTesto
        myVisualizzaTesto.sRisorsaDaVisualizzare = "Vocabolario Treccani"
        ' Automatic reading follows the global gbAutoReadMode setting.
        myVisualizzaTesto.bLetturaAutomatica = gbAutoReadMode
        myVisualizzaTesto.ShowDialog()
        ' Escaping the introduction returns to the menu without opening the Treccani dialog.
        If myVisualizzaTesto.escape Then
            EsciDaApp()
            Exit Sub
        End If
        Dim myTreccani As New Treccani
        myTreccani.ShowDialog()
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Writes the shared La Stampa marker but runs no cleanup after the dialog.
    ''' </summary>
    Private Sub OpenBibliotecaDonSoltenix()

        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else

            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_LASTAMPA) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_LASTAMPA).Close()
                End If
            Catch ex As Exception
            End Try
            Dim myWebBibliotecaDonSoltenix As New WebBibliotecaDonSoltenix
            myWebBibliotecaDonSoltenix.ShowDialog()
        End If
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Shows WinlucyLibroParlatoUICI directly, with no inApp flag, no connectivity check and no
    ''' EsciDaApp.
    ''' </summary>
    Private Sub OpenLibroParlatoUIC()
        Dim myLibroParlatoUIC As New Winlucy.Dialogs.WinlucyLibroParlatoUICI
        myLibroParlatoUIC.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shows LibroParlatoFeltre directly, outside the inApp and EsciDaApp pairing.
    ''' </summary>
    Private Sub OpenLibroParlatoFeltre()
        Dim myLibroParlatoFeltre As New LibroParlatoFeltre
        myLibroParlatoFeltre.ShowDialog()
    End Sub

    ''' <summary>
    ''' Empty handler; Enter on this entry has no effect.
    ''' </summary>
    Private Sub EnterLibroParlatoUIC()

    End Sub

    ''' <summary>
    ''' Empty handler; Enter on this entry has no effect.
    ''' </summary>
    Private Sub EnterLibroParlatoFeltre()

    End Sub

    ''' <summary>
    ''' Shows the Elenco_Menu_LibriDiTesto list repeatedly until the user escapes or picks something
    ''' other than gsMenuTelebook.
    ''' </summary>
    Private Sub OpenLibroFormatoElettronico()

        inApp = True

        ' Scelta remembers the last selected index so the list reopens on the entry just used. It
        ' starts at -1, so the first showing keeps the list's default selection.
        Dim Scelta As Integer = -1
        Dim mySelect As New SelezionaStringaInLista
        mySelect.sLabel = gsMsg_SelezionaSpazio
        Dim i = 0
        ' Each ReDim Preserve grows stringhe by one slot and keeps the earlier entries. With three
        ' entries, the array ends with indices 0 to 2 in menu order.
        For Each sStringa In Elenco_Menu_LibriDiTesto
            ReDim Preserve mySelect.stringhe(i)
            mySelect.stringhe(i) = sStringa
            i = i + 1
        Next
        Do
            If Scelta <> -1 Then mySelect.iElemToSelect = Scelta
            mySelect.ShowDialog()
            If mySelect.escape Then
                EsciDaApp()
                Exit Sub
            End If
            Dim Rit = mySelect.sResult
            Scelta = mySelect.iResult
            ' Only gsMenuTelebook stays in the loop; every other result exits it and falls through
            ' to EsciDaApp.
            Select Case Rit
                Case gsMenuTelebook

                    Dim myVis As New VisualizzaTesto
                    myVis.sRisorsaDaVisualizzare = gsMenuTelebook
                    myVis.bLetturaAutomatica = gbAutoReadMode
                    myVis.ShowDialog()

                    ' Escaping the Telebook introduction returns to the list rather than leaving
                    ' the whole feature.
                    If myVis.escape Then
                        Continue Do
                    End If
                    Dim myTeleBook As New Telebook
                    myTeleBook.ShowDialog()
                    ' A new Telebook is created on each pass, so each one is disposed once its
                    ' dialog closes.
                    myTeleBook.Dispose()
                Case Else
                    Exit Do
            End Select
        Loop

        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Unlike the other Internet launchers, the offline branch calls EsciDaApp and returns at once.
    ''' </summary>
    Private Sub OpenWikipedia()

        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
            EsciDaApp()
            Exit Sub
        End If

        Dim Ric As New Winlucy.Dialogs.WinlucyRichiediStringa(gsMenu_Trova, "")
        Ric.ShowDialog()
        ' Cancel leaves without searching; any other result goes on to read the entered value.
        If Ric.DialogResult = Windows.Forms.DialogResult.Cancel Then
            EsciDaApp()
            Exit Sub
        End If
        Dim Res = Ric.Value
        ' An empty search string is announced through speech and the Braille line instead of
        ' opening WebWikipedia.
        If Res <> "" Then
            Dim myWikipedia As New WebWikipedia
            myWikipedia.stringaRicercaInWikipedia = Res
            myWikipedia.ShowDialog()
        Else
            Dim s As String = gsMsg_StringaVuota
            Speech.SayString(s, 1)
            Braille.BrailleOutString(s, Len(s), False, 0, -1, -1)
        End If
        EsciDaApp()
    End Sub

    ''' <summary>
    ''' Shows an explanatory text, makes sure the ObveZa data files are present, then lets the user
    ''' pick a category whose database section is displayed. No connectivity check happens before
    ''' the download dialog.
    ''' </summary>
    Private Sub OpenObveza()

        inApp = True

        Dim scelta As Integer = 0
        Dim sDati As String = gsMsg_ObvezaPunto + vbCrLf + gsMsg_ObvezaCosae + vbCrLf + gsMsg_PremiInvioPerCont
        Dim myVisuProduct As New VisualizzaTesto
        myVisuProduct.bLetturaAutomatica = gbAutoReadMode
        myVisuProduct.sTestoDaVisualizzare = sDati
        myVisuProduct.ShowDialog()

        ' If any data file is missing, the download dialog runs only when the compressed copies
        ' are not all present. Unpacking always follows, and cancelling it leaves before the
        ' category list appears.
        If Not (ObveZa.EsistonoTuttiIObveZaFiles()) Then
            Dim myDown As New ObveZaDownload
            If Not ObveZa.EsistonoTuttiIObveZaFilesCompressiGZ() Then
                myDown.ShowDialog()
            End If

            Dim myUnzip As New ObveZaUnzip
            myUnzip.ShowDialog()
            If myUnzip.cancelUnZipping Then
                EsciDaApp()
                Exit Sub
            End If
        End If

        Dim iFound = 0
        Dim mySelect As New SelezionaStringaInLista
        mySelect.sLabel = gsMsg_SelCategoriaPP
        Dim i As Integer = 0
        ' Filled by index from Elenco_Categorie_Obveza, so list position i shows category i.
        For Each sStringa In Elenco_Categorie_Obveza
            ReDim Preserve mySelect.stringhe(i)
            mySelect.stringhe(i) = Elenco_Categorie_Obveza(i)
            i = i + 1
        Next
        If iFound Then
            mySelect.iElemToSelect = scelta
        Else
            mySelect.iElemToSelect = 0
        End If
        mySelect.ShowDialog()
        ' Escape on the category list leaves the feature.
        If mySelect.escape Then
            EsciDaApp()
            Exit Sub
        End If
        Dim Ris = mySelect.sResult
        scelta = mySelect.iResult
        ' Each category passes a fixed database key to MostraDatiDatabaseObveZa. Indietro
        ' and any unmatched result simply leave.
        Select Case Ris
            Case gsMenu_ObveZaSalute
                ObveZa.MostraDatiDatabaseObveZa("SALU")
            Case gsMenu_ObveZaRicette
                ObveZa.MostraDatiDatabaseObveZa("RICE")
            Case gsMenu_ObveZaGlossario
                ObveZa.MostraDatiDatabaseObveZa("GLOSSARI")
            Case gsMenu_ObveZaEconomiaDom
                ObveZa.MostraDatiDatabaseObveZa("ECO")
            Case gsMenu_Indietro
                EsciDaApp()
                Exit Sub
            Case Else
        End Select

        EsciDaApp()
    End Sub

    ''' <summary>
    ''' Writes the marker only when neither MAESTRO_PLUS nor MAESTRO3 is set. The Bibbia dialog
    ''' opens in every case, without a connectivity check.
    ''' </summary>
    Private Sub OpenSacraBibbiaCei()

        inApp = True
        If Not (MAESTRO_PLUS Or MAESTRO3) Then
            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_LABIBBIA) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_LABIBBIA).Close()
                End If
            Catch ex As Exception
            End Try
        End If
        Dim myBibbia As New Bibbia
        myBibbia.ShowDialog()
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Opens FileManager outside the inApp and EsciDaApp pairing.
    ''' </summary>
    Private Sub OpenExplorer()
        Dim myExplorer As New FileManager
        myExplorer.sDefaultFolder = ""
        myExplorer.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same pattern as OpenCultura, filling ListBox2 from menuGiochi.
    ''' </summary>
    Private Sub OpenGames()
        ListBox2.Items.Clear()
        For Each item As WinlucyMenuItem In menuGiochi
            ListBox2.Items.Add(item.Name)
        Next
        ListBox2Focus()
    End Sub

    Private Sub EnterGames()
        If ListBox2.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Try
            ' Uses the same index mapping as EnterCultura, and failures are swallowed the same
            ' way.
            menuGiochi(ListBox2.SelectedIndex).Open.Invoke()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The card game needs a Braille line. Without useBraille the user gets gsMsg_ServeRigaBraille
    ''' and the method leaves through EsciDaApp.
    ''' </summary>
    Private Sub OpenTessereBraille()

        inApp = True

        If Not useBraille Then
            Dim mes As New Messaggio()
            mes.sLabel = gsMsg_ServeRigaBraille
            mes.ShowDialog()
            EsciDaApp()
            Exit Sub
        End If
        Dim myGame As New BrailleCardsGame
        myGame.ShowDialog()
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Writes the marker only when neither MAESTRO_PLUS nor MAESTRO3 is set. The game form is
    ''' disposed after its modal dialog closes and before EsciDaApp.
    ''' </summary>
    Private Sub OpenBriscola()
        inApp = True
        If Not (MAESTRO_PLUS Or MAESTRO3) Then
            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_BRISCOLA) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_BRISCOLA).Close()
                End If
            Catch ex As Exception
            End Try
        End If
        Dim myBriscola As New Briscola
        myBriscola.ShowDialog()
        myBriscola.Dispose()
        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Launches with no marker and no conditions, then disposes the form once the dialog closes.
    ''' </summary>
    Private Sub OpenSlotMachine()
        inApp = True
        Dim mySlotMachine As New SlotMachine
        mySlotMachine.ShowDialog()
        mySlotMachine.Dispose()

        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Same marker condition and dispose order as OpenBriscola.
    ''' </summary>
    Private Sub OpenLabirinto()

        inApp = True
        If Not (MAESTRO_PLUS Or MAESTRO3) Then
            Try
                If Not System.IO.File.Exists(NOMEFILE_PRIMO_ACCESSO_LABIRINTO) Then
                    System.IO.File.Create(NOMEFILE_PRIMO_ACCESSO_LABIRINTO).Close()
                End If
            Catch ex As Exception
            End Try
        End If
        Dim myLabirinto As New Labirinto
        myLabirinto.ShowDialog()
        myLabirinto.Dispose()

        EsciDaApp()

    End Sub

    ''' <summary>
    ''' Never sets inApp, and the offline branch returns without calling EsciDaApp.
    ''' </summary>
    Private Sub OpenProducts()

        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
            Exit Sub
        End If
        Dim myProduct As New ProdottiGarrovel
        myProduct.ShowDialog()

    End Sub

    ''' <summary>
    ''' Measures the connection by timing one download, then pings the host from
    ''' My.Settings.HostPingVelocita and lists the results in a SelezionaStringaInLista dialog. Any
    ''' failure in the download, delete or ping shows a generic error message and writes the
    ''' exception text to the console.
    ''' </summary>
    Private Sub OpenVelocitaInternet()
        Dim url As New System.Uri("http://www.product-site.example/download/speedtest.txt")
        Dim PingUrl As String = My.Settings.HostPingVelocita
        Try
            Dim mySelect As New SelezionaStringaInLista
            mySelect.sLabel = "Dati connessione: "
            ' Tests availability with My.Computer.Network.IsAvailable rather than
            ' ConnectedToInternet.
            If Not My.Computer.Network.IsAvailable Then
                ReDim Preserve mySelect.stringhe(1)
                mySelect.stringhe(0) = "Stato: offline"
                mySelect.ShowDialog()
            Else
                Dim w As New WebClient
                ' TickCount gives milliseconds. Both readings bracket the synchronous DownloadFile
                ' call, so the difference covers only the download.
                Dim iStart As Double = Environment.TickCount
                w.DownloadFile(url, CARTELLA_DOCUMENTI_DEFAULT + "\" + "speedtest.txt")
                Dim iStop As Double = Environment.TickCount
                ' Floor acts on the millisecond difference before the division, so a 2500 ms
                ' download gives 2.5 s.
                Dim totale_sec As Double = Math.Floor(iStop - iStart) / 1000
                ' The download is counted as 1024 KB: for 2.5 s, 1024 / 2.5 = 409.6, which rounds
                ' to 410 and is shown as kb/s.
                Dim kb_sec As Double = Math.Round(1024 / totale_sec)
                ' The downloaded file only serves the timing, so it is deleted straight away.
                System.IO.File.Delete(CARTELLA_DOCUMENTI_DEFAULT + "\" + "speedtest.txt")
                Dim oPing As System.Net.NetworkInformation.Ping = New System.Net.NetworkInformation.Ping()
                ' Ping.Send blocks until a reply or a timeout; RoundtripTime is read from the
                ' reply below.
                Dim oPingReply As System.Net.NetworkInformation.PingReply = oPing.Send(PingUrl)
                ReDim Preserve mySelect.stringhe(4)
                mySelect.stringhe(0) = "Stato: online"
                mySelect.stringhe(1) = "Tempo download 1 MB: " + totale_sec.ToString + " s"
                mySelect.stringhe(2) = "Velocità: " + kb_sec.ToString + " kb/s"
                mySelect.stringhe(3) = "Ping: " + oPingReply.RoundtripTime.ToString + " ms"
                mySelect.ShowDialog()
            End If
        Catch ex As Exception
            Dim mes As New Messaggio
            mes.sLabel = "Errore durante il test. Premi invio."
            mes.ShowDialog()
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as OpenCultura, filling ListBox2 from menuStrumenti.
    ''' </summary>
    Private Sub OpenTools()
        ListBox2.Items.Clear()
        For Each item As WinlucyMenuItem In menuStrumenti
            ListBox2.Items.Add(item.Name)
        Next
        ListBox2Focus()
    End Sub

    Private Sub EnterTools()
        If ListBox2.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Try
            ' Uses the same index mapping as EnterCultura, and failures are swallowed the same
            ' way.
            menuStrumenti(ListBox2.SelectedIndex).Open.Invoke()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Runs checkWinLucyVersion only when online.
    ''' </summary>
    Private Sub OpenAggiornamentoWinLucy()

        inApp = True
        If Not ConnectedToInternet() Then
            Dim message As New Messaggio()
            message.sLabel = gsMsg_InternetKO
            message.ShowDialog()
        Else
            Dim wa As New WinLucyUpdate
            wa.checkWinLucyVersion()
            ' Sets inApp again after checkWinLucyVersion returns, so EsciDaApp below sees it set
            ' whatever the check did to it.
            inApp = True
        End If
        EsciDaApp()

    End Sub

    Private Sub OpenVersioneWinLucy()
        inApp = True
        Dim message As New Messaggio
        Dim sVersione As String
        sVersione = My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & _
                "." & My.Application.Info.Version.Build.ToString & "." & My.Application.Info.Version.Revision
        message.sLabel = gsMsg_WLVersione & sVersione & gsMsg_PuntoSpazioPremiInvio
        message.ShowDialog()
        EsciDaApp()
    End Sub

    ''' <summary>
    ''' Offers two support actions and leaves on escape, outside the inApp and EsciDaApp pairing.
    ''' </summary>
    Private Sub OpenSupport()
        Dim mySupport As New SelezionaStringaInLista
        mySupport.sLabel = "Seleziona scelta:"
        ReDim Preserve mySupport.stringhe(2)
        mySupport.stringhe(0) = "Richiedi assistenza"
        mySupport.stringhe(1) = "Avvia sessione remota"
        mySupport.ShowDialog()
        If mySupport.escape Then
            Exit Sub
        End If
        ' Only the exact text "Richiedi assistenza" requests support; any other non-escape result
        ' starts the remote session.
        Select Case mySupport.sResult
            Case "Richiedi assistenza"
                RequireSupport()
            Case Else
                OpenAvvioSessioneRemota()
        End Select

    End Sub


End Class
