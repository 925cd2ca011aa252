' Finds texts stored inside tar archives in CARTELLA_OBVEZA and shows them, using a JET database
' opened through OLEDB to map a search to an archive entry. Both searches follow the same pattern.
' A query fills parallel arrays of record ids and display strings, and a list dialog shows the
' strings. The chosen index picks the id used to fetch the File row, whose title and archive name
' locate the entry to extract and show in the text viewer. The list then reappears with the last
' choice preselected, until the user escapes. The existence checks report whether the plain or
' gzipped archive set is present, and CorreggiAccenti restores accented letters in extracted text.
Imports System.IO
Imports System.IO.Compression
Imports System.Data.OleDb
Imports WindowsApplication1.Winlucy.Dialogs

Module ObveZa


    ''' <summary>
    ''' Returns True only when every name in Common.ElencoObveZaFile exists in CARTELLA_OBVEZA.
    ''' Any exception while checking counts as a missing file.
    ''' </summary>
    Public Function EsistonoTuttiIObveZaFiles() As Boolean
        ' The loop stops at the first missing name, so an empty list counts as complete and
        ' returns True.
        Try
            For Each sFile As String In Common.ElencoObveZaFile
                If Not File.Exists(Path.Combine(Common.CARTELLA_OBVEZA, sFile)) Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same check as above, over the names in Common.ElencoObveZaFileTarGz.
    ''' </summary>
    Public Function EsistonoTuttiIObveZaFilesCompressiGZ() As Boolean
        ' As with the plain list, an empty list gives True and the first absent name gives False.
        Try
            For Each sFile As String In Common.ElencoObveZaFileTarGz
                If Not File.Exists(Path.Combine(Common.CARTELLA_OBVEZA, sFile)) Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function GetFileContent(ByVal sfileGZ As String, ByVal sFile As String) As String
        Dim ris As String = ""
        Dim strAct As String = Common.CARTELLA_OBVEZA

        Dim DirInfo As DirectoryInfo = New DirectoryInfo(strAct)
        Dim fileInfo As FileInfo = New FileInfo(sfileGZ)

        Return ris

    End Function

    ''' <summary>
    ''' Runs an interactive title search within one category: it asks for text until at least one
    ''' title matches, then alternates between the result list and the viewer. Every exit closes the
    ''' reader and the connection before returning: Cancel on the prompt, Escape on the list, or any
    ''' exception.
    ''' </summary>
    Public Sub MostraDatiDatabaseObveZa(ByVal categoria As String)

        Dim startIndex As Integer = 0

        Dim OleDbRdr As OleDbDataReader = Nothing

        Dim DbCon As OleDbConnection = Nothing

        Try

            Dim sConnessione As String = "Provider=Microsoft.JET.OLEDB.4.0;Data Source="
            sConnessione = sConnessione + Common.NOME_FILE_DB_OBVEZA

            ' Mono has no OleDb: its OleDbConnection throws from the constructor and again from the
            ' finalizer of the half-made object, which ends the program. On Mono the database is
            ' therefore not opened, and the error below is shown.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New NotSupportedException("OleDb is not implemented.")
            DbCon = New OleDbConnection(sConnessione)
            DbCon.Open()

            Dim sSQL As String

            Dim textForSearch As String
            Dim richiesta As WinlucyRichiediStringa
            Dim nNumero As Integer
            Dim idToSearch() As Integer
            Dim objSelezione As SelezionaStringaInLista = Nothing


            ' Repeats the prompt until a search finds something; each pass makes a fresh list
            ' object, so no strings from an earlier empty search carry over.
            Do While (True)

                richiesta = New WinlucyRichiediStringa("Cosa cerchi", "")

                richiesta.Text = "Cosa cerchi"
                richiesta.ShowDialog()

                If richiesta.DialogResult = DialogResult.Cancel Then

                    If (Not OleDbRdr Is Nothing) Then
                        OleDbRdr.Close()
                    End If
                    If (Not DbCon Is Nothing) Then
                        DbCon.Close()
                    End If
                    Exit Sub
                End If

                textForSearch = richiesta.Value


                sSQL = "SELECT * FROM File " &
                    "WHERE FileDAT=? AND Titolo LIKE ?"


                Dim cmd As OleDbCommand = New OleDbCommand(sSQL, DbCon)
                ' A Nothing category becomes an empty string, so the parameter always has a value;
                ' OleDb binds the ? markers by position, so the parameters must be added as
                ' FileDAT, then Titolo.
                cmd.Parameters.AddWithValue("@FileDAT", If(categoria, ""))
                ' The text is upper-cased and wrapped in % wildcards, so typing "ros" matches any
                ' title containing ROS.
                cmd.Parameters.AddWithValue("@Titolo", "%" & textForSearch.ToUpper() & "%")
                ' Only one reader is kept on the connection: the one from an earlier pass is
                ' closed before the new one opens.
                If (Not OleDbRdr Is Nothing) Then
                    OleDbRdr.Close()
                End If
                OleDbRdr = cmd.ExecuteReader()

                nNumero = 0

                idToSearch = Nothing

                objSelezione = New SelezionaStringaInLista()

                Dim cc As Integer = 0

                ' Column 0 of each File row fills idToSearch and column 2 fills the list strings,
                ' each array growing by one per row, so list entry i always belongs to
                ' idToSearch(i).
                Do While (OleDbRdr.Read())
                    ReDim Preserve idToSearch(cc)
                    idToSearch(cc) = OleDbRdr.Item(0)
                    ReDim Preserve objSelezione.stringhe(cc)
                    objSelezione.stringhe(cc) = OleDbRdr.Item(2)
                    cc += 1
                Loop


                nNumero = cc

                objSelezione.sLabel = ""


                ' No match shows the not-found message and asks again; any match leaves the prompt
                ' loop with objSelezione, idToSearch and nNumero ready for the list loop.
                If (nNumero = 0) Then
                    Dim messaggio As New Messaggio()

                    messaggio.sLabel = textForSearch & Common.gsMsg_SpazioNonTrovataPremiInvio
                    messaggio.ShowDialog()
                Else
                    Exit Do
                End If

            Loop


            ' Exactly one hit uses the singular message, any other count the plural one, e.g. 3
            ' hits gives "3" followed by gsMsg_spazioTrovati.
            If nNumero = 1 Then

                objSelezione.sLabel = nNumero & Common.gsMsg_spazioTrovato
            Else
                objSelezione.sLabel = nNumero & Common.gsMsg_spazioTrovati

            End If

            Do While (True)


                ' Both branches set iElemToSelect to startIndex, which holds the last chosen
                ' index, so the list reopens on the entry just read; on the first pass it is 0.
                If (Not startIndex = 0) Then
                    objSelezione.iElemToSelect = startIndex
                Else
                    objSelezione.iElemToSelect = 0
                End If

                objSelezione.ShowDialog()

                If (objSelezione.escape = True) Then

                    If (Not OleDbRdr Is Nothing) Then
                        OleDbRdr.Close()
                    End If
                    If (Not DbCon Is Nothing) Then
                        DbCon.Close()
                    End If
                    Exit Sub
                End If


                Dim rispostaUtente As Integer = objSelezione.iResult


                startIndex = objSelezione.iResult

                ' The chosen list index is mapped back to its IdFile through the parallel array
                ' filled by the search query.
                sSQL = "SELECT * FROM File WHERE IdFile=" &
                               idToSearch(rispostaUtente)
                Dim cmd2 As OleDbCommand = New OleDbCommand(sSQL, DbCon)
                If (Not OleDbRdr Is Nothing) Then
                    OleDbRdr.Close()
                End If
                OleDbRdr = cmd2.ExecuteReader()



                Dim titolo As String = ""
                Dim nomeFile As String = ""


                ' Column 1 names the entry inside the archive and column 4 plus ".tar" names the
                ' archive; if no row comes back, both stay empty and the archive path becomes
                ' ".tar" under CARTELLA_OBVEZA.
                If OleDbRdr.Read() Then

                    titolo = OleDbRdr.Item(1).ToString()
                    nomeFile = OleDbRdr.Item(4).ToString() & ".tar"
                End If

                Dim sTestoDaVisualizzare As String = Trim(Tar.ExtractFileFromTarFileAsString(Path.Combine(Common.CARTELLA_OBVEZA, nomeFile), titolo))

                sTestoDaVisualizzare = CorreggiAccenti(sTestoDaVisualizzare)

                Dim tv As New VisualizzaTesto()
                tv.sTestoDaVisualizzare = sTestoDaVisualizzare
                tv.bLetturaAutomatica = Common.gbAutoReadMode
                ' After the viewer closes, control returns to the list, so several texts can be
                ' read in one search.
                tv.ShowDialog()
            Loop


        Catch ex As Exception


            ' Any failure, in the Query, the archive read or the viewer, ends the whole search
            ' with this one message.
            Dim messaggiotesto As New Messaggio()

            messaggiotesto.sLabel = "Errore accesso al database. Premi Invio."
            messaggiotesto.ShowDialog()

            If (Not OleDbRdr Is Nothing) Then
                OleDbRdr.Close()
            End If

            If (Not DbCon Is Nothing) Then
                DbCon.Close()
            End If

            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the string one character at a time. Each character whose code is one of the twelve
    ''' listed values becomes the accented letter written beside it, and every other character is
    ''' copied unchanged; e.g. a character with code 133 becomes à. Leading and trailing line breaks
    ''' and spaces are then removed. An empty or Nothing input, or any exception, gives an empty
    ''' string.
    ''' </summary>
    Public Function CorreggiAccenti(ByVal s As String) As String
        Try

            If s = "" Then
                Return ""
            End If

            Dim newstring As String = ""


            For i As Integer = 0 To s.Length - 1

                Dim carattere As Char = s.Substring(i, 1)
                Dim n As Integer

                ' Convert.ToInt32 on a Char yields its UTF-16 code unit, which is what the
                ' branches below compare.
                n = Convert.ToInt32(carattere)


                If n = 133 Then
                    newstring = newstring & "à"
                ElseIf n = 130 Then
                    newstring = newstring & "é"
                ElseIf n = 138 Then
                    newstring = newstring & "è"
                ElseIf n = 141 Then
                    newstring = newstring & "ì"
                ElseIf n = 149 Then
                    newstring = newstring & "ò"
                ElseIf n = 151 Then
                    newstring = newstring & "ù"
                ElseIf n = 183 Then
                    newstring = newstring & "À"
                ElseIf n = 144 Then
                    newstring = newstring & "É"
                ElseIf n = 212 Then
                    newstring = newstring & "È"
                ElseIf n = 222 Then
                    newstring = newstring & "Ì"
                ElseIf n = 227 Then
                    newstring = newstring & "Ò"
                ElseIf n = 235 Then
                    newstring = newstring & "Ù"
                Else
                    newstring = newstring & carattere
                End If
            Next

            newstring = newstring.TrimStart(vbCrLf, vbCr, vbLf, " ")
            newstring = newstring.TrimEnd(vbCrLf, vbCr, vbLf, " ")

            Return newstring

        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Looks up stringaRicerca as an exact word in the Parole table and lets the user open the
    ''' texts it points to, with the same list-and-viewer loop as MostraDatiDatabaseObveZa. It does
    ''' not prompt again when nothing matches; the list dialog is shown regardless. Extracted text
    ''' is shown without CorreggiAccenti, and the error message appends the exception text.
    ''' </summary>
    Public Sub RicercaInDatabaseObveZa(ByVal stringaRicerca As String)

        Dim startIndex As Integer = 0

        Dim OleDbRdr As OleDbDataReader = Nothing
        Dim OleDbRdr2 As OleDbDataReader = Nothing
        Dim OleDbRdr3 As OleDbDataReader = Nothing

        Dim DbCon As OleDbConnection = Nothing

        Try

            Dim sConnessione As String = "Provider=Microsoft.JET.OLEDB.4.0;Data Source="
            sConnessione = sConnessione + Common.NOME_FILE_DB_OBVEZA

            DbCon = New OleDbConnection(sConnessione)
            DbCon.Open()


            Dim sSQL As String

            ' This is an exact match, unlike the LIKE search on titles in
            ' MostraDatiDatabaseObveZa.
            sSQL = "SELECT * FROM Parole " &
                "WHERE Parola=?"


            Dim cmd As OleDbCommand = New OleDbCommand(sSQL, DbCon)
            cmd.Parameters.AddWithValue("@Parola", If(stringaRicerca, ""))
            OleDbRdr = cmd.ExecuteReader()

            Dim idToSearch() As Integer = Nothing

            Dim objSelezione As New SelezionaStringaInLista()
            objSelezione.sLabel = ""

            Dim cc As Integer = 0

            ' Column 0 of each Parole row is kept as the IdFile later looked up in File, and
            ' column 1 is the text shown in the list.
            Do While (OleDbRdr.Read())
                ReDim Preserve objSelezione.stringhe(cc)
                ReDim Preserve idToSearch(cc)
                idToSearch(cc) = OleDbRdr.Item(0)
                objSelezione.stringhe(cc) = OleDbRdr.Item(1)
                cc += 1
            Loop

            Do While (True)


                If (Not startIndex = 0) Then
                    objSelezione.iElemToSelect = startIndex
                Else
                    objSelezione.iElemToSelect = 0
                End If

                objSelezione.ShowDialog()

                If (objSelezione.escape = True) Then

                    If (Not OleDbRdr Is Nothing) Then
                        OleDbRdr.Close()
                    End If
                    If (Not DbCon Is Nothing) Then
                        DbCon.Close()
                    End If
                    If (Not OleDbRdr2 Is Nothing) Then
                        OleDbRdr2.Close()
                    End If
                    Exit Sub
                End If


                Dim rispostaUtente As Integer = objSelezione.iResult


                startIndex = objSelezione.iResult

                ' Each choice opens its own reader, OleDbRdr3, closed right after its single row
                ' is read, while OleDbRdr from the word query stays open until exit.
                sSQL = "SELECT * FROM File WHERE IdFile=" &
                               idToSearch(rispostaUtente)
                Dim cmd2 As OleDbCommand = New OleDbCommand(sSQL, DbCon)
                OleDbRdr3 = cmd2.ExecuteReader()

                Dim titolo As String = ""
                Dim nomeFile As String = ""

                If OleDbRdr3.Read() Then

                    titolo = OleDbRdr3.Item(1).ToString()
                    nomeFile = OleDbRdr3.Item(4).ToString() & ".tar"
                End If
                OleDbRdr3.Close()

                Dim sTestoDaVisualizzare As String = Trim(Tar.ExtractFileFromTarFileAsString(Path.Combine(Common.CARTELLA_OBVEZA, nomeFile), titolo))

                Dim tv As New VisualizzaTesto()
                tv.sTestoDaVisualizzare = sTestoDaVisualizzare
                tv.bLetturaAutomatica = Common.gbAutoReadMode
                tv.ShowDialog()
            Loop


        Catch ex As Exception

            Dim messaggiotesto As New Messaggio()

            messaggiotesto.sLabel = "Errore accesso al database. Premi Invio. " & ex.Message
            messaggiotesto.ShowDialog()

            ' Each reader that may have been opened is closed along with the connection; every one
            ' is checked for Nothing because the failure can come before it was assigned.
            If (Not OleDbRdr Is Nothing) Then
                OleDbRdr.Close()
            End If

            If (Not DbCon Is Nothing) Then
                DbCon.Close()
            End If

            If (Not OleDbRdr2 Is Nothing) Then
                OleDbRdr2.Close()
            End If

            If (Not OleDbRdr3 Is Nothing) Then
                OleDbRdr3.Close()
            End If

            Exit Sub
        End Try
    End Sub

End Module
