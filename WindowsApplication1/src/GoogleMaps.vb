' Asks the user for a start, a destination and a travel mode through modal dialogs, queries the
' Google Directions web service in XML form, and shows the route's steps or an error message.
' CalcolaPercorso drives the dialogs and then calls GetDirectionsXML for the raw response text. It
' passes that text to getStepsFromXML, which gives back both a status string and a list of
' StepRoute entries. Any failure in either helper comes back as Nothing, which the caller shows as
' an error.
Imports System.IO
Imports System.Net

Module GoogleMaps
    ''' <summary>
    ''' Appended unescaped as the key parameter of every request built by GetDirectionsXML.
    ''' </summary>
    Private Google_Api_Key As String = "YOUR_GOOGLE_API_KEY"
    ''' <summary>
    ''' Runs one search and returns. The outer loop repeats only when the start is left empty or the
    ''' destination dialog is cancelled. Cancelling the start dialog ends the method.
    ''' </summary>
    Public Sub CalcolaPercorso()
        Dim sOrigin As String = ""
        Dim sDestination As String = ""
        Dim sMode As String = "DRIVING"
        Dim inputB As New Messaggio
        ' inputB is reused for every "required value" message in both loops.
        Do
            Dim newRicerca As New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa("Partenza", sOrigin)
            newRicerca.Text = "Partenza"
            newRicerca.ShowDialog()
            If newRicerca.DialogResult = DialogResult.Cancel Then
                Exit Do
            End If
            sOrigin = newRicerca.Value
            If sOrigin = "" Then
                inputB.sLabel = gsMsg_DatoObbligat
                inputB.ShowDialog()
                Continue Do
            End If
            Dim bAnnullato As Boolean = False
            Dim selezriga2 As SelezionaStringaInLista = Nothing
            ' The inner loop keeps asking for the destination until a mode is picked. Escaping the
            ' mode list brings back the destination prompt rather than the start prompt.
            Do
                Dim newRicerca2 As New WindowsApplication1.Winlucy.Dialogs.WinlucyRichiediStringa("Arrivo", sDestination)
                newRicerca2.Text = "Arrivo"
                newRicerca2.ShowDialog()
                If newRicerca2.DialogResult = DialogResult.Cancel Then
                    ' The flag tells the outer loop to go back to the start prompt instead of
                    ' running the query.
                    bAnnullato = True
                    Exit Do
                End If
                sDestination = newRicerca2.Value
                If sDestination = "" Then
                    inputB.sLabel = gsMsg_DatoObbligat
                    inputB.ShowDialog()
                Else
                    Dim arrModalita As New ArrayList
                    arrModalita.Add("Auto")
                    arrModalita.Add("Bicicletta")
                    arrModalita.Add("Trasporto pubblico")
                    arrModalita.Add("A piedi")
                    selezriga2 = New SelezionaStringaInLista
                    selezriga2.sLabel = "Seleziona modalità"
                    Dim riga3 As Integer = 0
                    For Each elem In arrModalita
                        ' The array grows by one slot per item, so after the four modes it holds
                        ' indexes 0 to 3 in list order.
                        ReDim Preserve selezriga2.stringhe(riga3)
                        selezriga2.stringhe(riga3) = elem.ToString
                        riga3 = riga3 + 1
                    Next
                    selezriga2.ShowDialog()
                    If Not selezriga2.escape Then
                        Exit Do
                    End If
                End If
            Loop
            If bAnnullato Then
                Continue Do
            End If
            ' Maps the Italian label to the API's mode value. A result matching no case leaves
            ' sMode at its DRIVING default.
            Select Case selezriga2.sResult
                Case "Auto"
                    sMode = "DRIVING"
                Case "Bicicletta"
                    sMode = "BICYCLING"
                Case "Trasporto pubblico"
                    sMode = "TRANSIT"
                Case "A piedi"
                    sMode = "WALKING"
            End Select
            Dim sResponse As String = GetDirectionsXML(sOrigin, sDestination, sMode)
            Dim status As String = ""
            Dim steps As ArrayList = New ArrayList
            ' The fresh ArrayList is replaced by the returned list, which may be Nothing. status
            ' is filled through the ByRef parameter even when the list is Nothing.
            steps = getStepsFromXML(sResponse, status)
            ' An OK status can still come with an empty list when the step and distance row counts
            ' do not line up. In that case the dialog opens with no lines.
            If status = "OK" And steps IsNot Nothing Then

                Dim selezriga As New SelezionaStringaInLista
                selezriga.sLabel = "Percorso:"
                Dim riga As Integer = 0
                For Each elem In steps
                    ReDim Preserve selezriga.stringhe(riga)
                    ' Each line is the plain instruction text, a space, then the distance text.
                    ' The last entry is the "Distanza totale" row.
                    selezriga.stringhe(riga) = CType(elem, StepRoute).sStep & " " & CType(elem, StepRoute).sDistanza
                    riga = riga + 1
                Next
                selezriga.ShowDialog()
            Else
                Dim errorString As String = ""
                ' An empty status, which is what a failed download or parse leaves, falls to Case
                ' Else and shows "Errore generico".
                Select Case status
                    Case "NOT_FOUND"
                        errorString = "Non trovato"
                    Case "ZERO_RESULTS"
                        errorString = "Nessun risultato"
                    Case "MAX_WAYPOINTS_EXCEEDED"
                        errorString = "Supero limite waypoint"
                    Case "INVALID_REQUEST"
                        errorString = "Richiesta non valida"
                    Case "OVER_QUERY_LIMIT"
                        errorString = "Supero limite query"
                    Case "REQUEST_DENIED"
                        errorString = "Richiesta respinta"
                    Case "UNKNOWN_ERROR"
                        errorString = "Errore sconosciuto"
                    Case Else
                        errorString = "Errore generico"
                End Select
                Dim errorMsg As New Messaggio
                errorMsg.sLabel = "Errore: " & errorString & ". Premi invio."
                errorMsg.ShowDialog()
            End If
            ' Leaves after a single query whatever its outcome.
            Exit Do
        Loop

    End Sub
    ''' <summary>
    ''' Returns the response body as a string, or Nothing on any exception, including network and
    ''' HTTP errors.
    ''' </summary>
    Public Function GetDirectionsXML(ByVal sOrigin As String, _
                   ByVal sDestination As String, _
                   ByVal sTravelMode As String) As String

        Try

            ' Spaces are escaped to %20 and then turned into +. For example, "Via Roma 1" becomes
            ' "Via+Roma+1".
            sOrigin = Uri.EscapeDataString(sOrigin).Replace("%20", "+")
            sDestination = Uri.EscapeDataString(sDestination).Replace("%20", "+")

            Dim uriRequest As New Uri("https://maps.googleapis.com/maps/api/directions/xml?origin=" & _
                                 sOrigin & "&destination=" & sDestination & "&language=it&mode=" & sTravelMode & "&key=" & Google_Api_Key)
            Dim wReq As WebRequest = WebRequest.Create(uriRequest)
            Using wResponse As HttpWebResponse = CType(wReq.GetResponse(), HttpWebResponse)
            Dim pStream As Stream = wResponse.GetResponseStream()

            Using reader As StreamReader = New StreamReader(pStream)
            Dim sResponse As String = reader.ReadToEnd()

            ' The reader, stream and response are closed explicitly before returning, and the
            ' Using blocks close them again on exit.
            reader.Close()
            pStream.Close()
            wResponse.Close()

            'Return the string of XML, of course, you       could use an XMLReader or
            'XMLDocument to traverse this string here
            Return sResponse
            End Using
            End Using

        Catch ex As Exception

            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Loads the XML into a DataSet, whose inferred tables give one table per repeated element
    ''' name. It sets statusResponse from the DirectionsResponse table and builds the step list.
    ''' Nothing is returned for a non-OK status, a missing root table or any exception. A Nothing
    ''' input makes the StringReader constructor throw, so it ends up in the outer Catch.
    ''' </summary>
    Public Function getStepsFromXML(sXML As String, ByRef statusResponse As String) As ArrayList
        Try
            ' Cleared first so that every early return leaves an empty status rather than a
            ' previous value.
            statusResponse = ""
            Dim ds As DataSet = New DataSet()
            ds.DataSetName = "DirectionsResponse"
            Dim sr As StringReader = New StringReader(sXML)
            ds.ReadXml(sr)
            Try
                sr.Close()
            Catch ex As Exception
                Return Nothing
            End Try

            Dim stepsList As New ArrayList

            If ds.Tables.Contains("DirectionsResponse") AndAlso ds.Tables("DirectionsResponse") IsNot System.DBNull.Value Then
                Dim sStatus As String = ""
                ' If several rows carry a status, the last non-null one wins.
                For i As Integer = 0 To ds.Tables("DirectionsResponse").Rows.Count - 1
                    If ds.Tables("DirectionsResponse").Rows(i)("status") IsNot System.DBNull.Value Then
                        sStatus = CType(ds.Tables("DirectionsResponse").Rows(i)("status"), String)
                    End If
                Next
                statusResponse = sStatus
                If sStatus = "OK" Then
                    Dim sCurrStep As String = ""
                    Dim sDistance As String = ""
                    If ds.Tables.Contains("step") AndAlso ds.Tables("step") IsNot System.DBNull.Value Then
                        ' Requires exactly one more distance row than step rows. Distance row i is
                        ' paired with step i, and the extra last row is used as the total. For
                        ' example, 3 steps and 4 distance rows give entries 0 to 2 plus the total,
                        ' 4 in all. Any other count returns an empty list with status OK.
                        If ds.Tables("step").Rows.Count = ds.Tables("distance").Rows.Count - 1 Then
                            For i As Integer = 0 To ds.Tables("step").Rows.Count - 1
                                sCurrStep = ""
                                sDistance = ""
                                Dim step_ As New StepRoute

                                If ds.Tables("step").Columns.Count > 0 AndAlso
                                ds.Tables("step").Columns.Contains("html_instructions") AndAlso
                                ds.Tables("step").Rows(i)("html_instructions") IsNot DBNull.Value Then
                                    sCurrStep = CType(ds.Tables("step").Rows(i)("html_instructions"), String)
                                End If

                                If ds.Tables("distance").Columns.Count > 0 AndAlso
                                ds.Tables("distance").Columns.Contains("text") AndAlso
                                ds.Tables("distance").Rows(i)("text") IsNot DBNull.Value Then
                                    sDistance = CType(ds.Tables("distance").Rows(i)("text"), String)
                                End If

                                ' The instruction is passed through
                                ' Stringhe.GetOnlyTextFromHtmlString before it is stored.
                                step_.sStep = Stringhe.GetOnlyTextFromHtmlString(sCurrStep)
                                step_.sDistanza = sDistance
                                stepsList.Add(step_)
                            Next
                            ' Uses the last distance row, the one left unpaired by the loop above,
                            ' as the "Distanza totale" entry.
                            Dim countDST As Integer = ds.Tables("distance").Rows.Count
                            If countDST > 0 _
                                AndAlso ds.Tables("distance").Columns.Contains("text") _
                                AndAlso ds.Tables("distance").Rows(countDST - 1)("text") IsNot DBNull.Value Then
                                Dim stepF As New StepRoute

                                sDistance = CType(ds.Tables("distance").Rows(countDST - 1)("text"), String)
                                stepF.sStep = "Distanza totale"
                                stepF.sDistanza = sDistance
                                stepsList.Add(stepF)

                            End If
                        End If
                    End If
                    Return stepsList

                Else
                    Return Nothing
                End If
            End If

            Return Nothing

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' One displayed line of the route: the instruction text and its distance text, both as
    ''' received after processing.
    ''' </summary>
    Private Structure StepRoute
        Public sStep As String
        Public sDistanza As String
    End Structure
End Module
