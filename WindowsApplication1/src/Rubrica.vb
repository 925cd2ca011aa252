' Keeps an in-memory address book in the module-level array gContacts, with nContacts as its
' count, and moves it to and from an XML file through a DataSet holding one table of eleven text
' columns. LoadContactsFromXMLFile fills the array from a file, SaveContacts2XMLFile sorts it and
' writes it back, and AddressBookCreation with CreaRubrica seeds a new file with one fixed entry.
' The dialog-driven functions add, edit, delete, browse and search entries through
' WinlucyRichiediStringa prompts and SelezionaStringaInLista lists. The add, edit and delete
' functions change only the array, so a save call is needed before their changes reach the file.
' Sorting happens on load, on save and after each add, and it moves entries to new indices.
#Region "IMPORT"

Imports System.IO
Imports WindowsApplication1.Winlucy

#End Region

Module Rubrica

#Region "COSTANTI"
    ''' <summary>
    ''' The number of fields in a contact and of columns in the Nominativi table.
    ''' AggiungiPersonaAlDataSet and the detail views in ConsultaRubrica and RicercaInRubrica size
    ''' their arrays with an upper bound of this value minus one. Indices 0 to 10 must therefore
    ''' line up with the eleven columns added in InizializzaDataSet.
    ''' </summary>
    Const NUMERO_CAMPI_NOME_RUBRICA As Integer = 11
#End Region

#Region "VARIABILI"
    ''' <summary>
    ''' The number of entries in gContacts. AddPersonToContacts uses it as the next free index and
    ''' DeletePersonFromContacts resets it from the array length, so it must stay equal to
    ''' gContacts.Length whenever the array is changed.
    ''' </summary>
    Public nContacts As Integer = 0
    ''' <summary>
    ''' The shared contact array that every function below reads or writes. It is Nothing until the
    ''' first add or load. After the last entry is deleted it is an empty array rather than Nothing,
    ''' so IsNot Nothing checks still pass with zero entries.
    ''' </summary>
    Public gContacts As PERSONA_RUBRICA() = Nothing
#End Region

#Region "FUNZIONI CARICAMENTO LISTA DA FILE XML"
    ' Sort the list of persons
    Private Sub SortContacts()
        ' A Nothing array is tolerated, so callers may sort before any contact exists. The order
        ' comes from RubCompare, and sorting in place changes the index of existing entries.
        If gContacts Is Nothing Then Exit Sub
        Array.Sort(gContacts, New RubCompare)
    End Sub

    ' Add a person to the list
    Public Sub AddPersonToContacts(ByVal p As PERSONA_RUBRICA)
        ' ReDim Preserve grows the array by exactly one slot, and it also works when the array is
        ' still Nothing. Example: with nContacts = 2 the array becomes indices 0..2, the new
        ' person goes at index 2 and nContacts becomes 3.
        ReDim Preserve gContacts(nContacts)
        gContacts(nContacts) = p
        nContacts += 1
    End Sub

    ''' <summary>
    ''' Replaces the entry at index i in place without re-sorting, so an edited surname keeps its
    ''' old position until the next SortContacts call. A Nothing array or an index outside
    ''' 0..Count-1 is ignored and nothing changes.
    ''' </summary>
    Public Sub UpdatePersonToContacts(ByVal p As PERSONA_RUBRICA, ByVal i As Integer)
        If gContacts Is Nothing Then Exit Sub
        Dim iCount As Integer = gContacts.Count
        If i < 0 Or i >= iCount Then Exit Sub
        gContacts(i) = p
    End Sub

    ''' <summary>
    ''' Removes index i by shifting every later entry one place to the left and then shrinking the
    ''' array by one. Example: with four entries and i = 1 the loop copies 2 to 1 and 3 to 2, and
    ''' the array is then cut to three. With a single entry the loop does not run, and ReDim to -1
    ''' leaves an empty array.
    ''' </summary>
    Public Sub DeletePersonFromContacts(ByVal i As Integer)
        If gContacts Is Nothing Then Exit Sub
        Dim iCount As Integer = gContacts.Count
        If i < 0 Or i >= iCount Then Exit Sub
        For j As Integer = i To iCount - 2
            gContacts(j) = gContacts(j + 1)
        Next
        ReDim Preserve gContacts(iCount - 2)
        ' nContacts is taken from the new array length rather than decremented, which keeps it
        ' equal to the array size.
        nContacts = gContacts.Length
    End Sub

    ' Init the person dataset
    Private Sub InizializzaDataSet(ByRef ds As DataSet)
        ' Builds the empty schema used for saving. The DataSet name becomes the XML root element
        ' and the table name becomes the element of each row. The column order must match the
        ' positions filled by AggiungiPersonaAlDataSet, and the column names, accented Città
        ' included, must match those LoadContactsFromXMLFile reads back.
        ds.DataSetName = "Rubrica"
        ds.Tables.Add("Nominativi")
        ds.Tables("Nominativi").Columns.Add("Nome")
        ds.Tables("Nominativi").Columns.Add("Cognome")
        ds.Tables("Nominativi").Columns.Add("Indirizzo")
        ds.Tables("Nominativi").Columns.Add("Cap")
        ds.Tables("Nominativi").Columns.Add("Città")
        ds.Tables("Nominativi").Columns.Add("Provincia")
        ds.Tables("Nominativi").Columns.Add("Telefono")
        ds.Tables("Nominativi").Columns.Add("Cellulare")
        ds.Tables("Nominativi").Columns.Add("Email principale")
        ds.Tables("Nominativi").Columns.Add("Email secondaria")
        ds.Tables("Nominativi").Columns.Add("Note")
    End Sub

    ' Load the address book file on a dataset
    Public Function LoadContactsFromXMLFile(ByVal sNomeFile As String) As Boolean
        ' Clears the shared list before reading. A missing file returns False with the list empty.
        ' A read error, or a file without the Nominativi table or one of its named columns, also
        ' returns False, leaving the list empty or partly filled. On success, each row becomes one
        ' contact, a DBNull cell becomes an empty string, and the list is sorted once at the end.
        Try

            ' Init the contact list
            gContacts = Nothing
            nContacts = 0

            ' Dataset creation and structure
            Dim dsRubrica As New DataSet
            ' Only the name is set here. ReadXml then infers the tables and columns from the file
            ' itself, so the schema from InizializzaDataSet is not applied on load.
            dsRubrica.DataSetName = "Rubrica"

            ' Fill the dataset with the content of the xml file
            If File.Exists(sNomeFile) Then
                ' Apro il file XML
                dsRubrica.ReadXml(sNomeFile)

                ' Set to True whenever a column of the current row holds a value. It is checked
                ' before the row is added to the list.
                Dim bCampiPieni As Boolean = False

                Dim oContact As New PERSONA_RUBRICA

                ' Rows are read in file order. Item looks up each column by name, so a column
                ' absent from the file raises an exception, which the Catch turns into False.
                For i As Integer = 0 To dsRubrica.Tables("Nominativi").Rows.Count - 1
                    ' ReadXml leaves DBNull in a cell whose element is missing from that row.
                    ' Mapping it to an empty string lets the search and display code call string
                    ' methods on every field.
                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Nome") IsNot DBNull.Value Then
                        oContact.nome = dsRubrica.Tables("Nominativi").Rows(i).Item("Nome")
                        bCampiPieni = True
                    Else
                        oContact.nome = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Cognome") IsNot DBNull.Value Then
                        oContact.cognome = dsRubrica.Tables("Nominativi").Rows(i).Item("Cognome")
                        bCampiPieni = True
                    Else
                        oContact.cognome = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Indirizzo") IsNot DBNull.Value Then
                        oContact.indirizzo = dsRubrica.Tables("Nominativi").Rows(i).Item("Indirizzo")
                        bCampiPieni = True
                    Else
                        oContact.indirizzo = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Cap") IsNot DBNull.Value Then
                        oContact.cap = dsRubrica.Tables("Nominativi").Rows(i).Item("Cap")
                        bCampiPieni = True
                    Else
                        oContact.cap = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Cap") IsNot DBNull.Value Then
                        oContact.cap = dsRubrica.Tables("Nominativi").Rows(i).Item("Cap")
                        bCampiPieni = True
                    Else
                        oContact.cap = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Città") IsNot DBNull.Value Then
                        oContact.citta = dsRubrica.Tables("Nominativi").Rows(i).Item("Città")
                        bCampiPieni = True
                    Else
                        oContact.citta = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Provincia") IsNot DBNull.Value Then
                        oContact.provincia = dsRubrica.Tables("Nominativi").Rows(i).Item("Provincia")
                        bCampiPieni = True
                    Else
                        oContact.provincia = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Telefono") IsNot DBNull.Value Then
                        oContact.telefono = dsRubrica.Tables("Nominativi").Rows(i).Item("Telefono")
                        bCampiPieni = True
                    Else
                        oContact.telefono = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Cellulare") IsNot DBNull.Value Then
                        oContact.cellulare = dsRubrica.Tables("Nominativi").Rows(i).Item("Cellulare")
                        bCampiPieni = True
                    Else
                        oContact.cellulare = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Email principale") IsNot DBNull.Value Then
                        oContact.email1 = dsRubrica.Tables("Nominativi").Rows(i).Item("Email principale")
                        bCampiPieni = True
                    Else
                        oContact.email1 = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Email secondaria") IsNot DBNull.Value Then
                        oContact.email2 = dsRubrica.Tables("Nominativi").Rows(i).Item("Email secondaria")
                        bCampiPieni = True
                    Else
                        oContact.email2 = ""
                    End If

                    If dsRubrica.Tables("Nominativi").Rows(i).Item("Note") IsNot DBNull.Value Then
                        oContact.note = dsRubrica.Tables("Nominativi").Rows(i).Item("Note")
                        bCampiPieni = True
                    Else
                        oContact.note = ""
                    End If

                    ' Appending goes through AddPersonToContacts, which keeps nContacts equal to
                    ' the array length.
                    If bCampiPieni Then AddPersonToContacts(oContact)

                Next

                ' The list is sorted once after all rows are in, rather than after each row.
                SortContacts()

                LoadContactsFromXMLFile = True
            Else
                ' A missing file is not an exception. It returns False with the list already
                ' cleared above.
                LoadContactsFromXMLFile = False
            End If
        Catch ex As Exception
            LoadContactsFromXMLFile = False
        End Try

    End Function
    ''' <summary>
    ''' Sorts the shared list in place first, so an index a caller held before saving may now point
    ''' to a different contact. Every entry then becomes one row of a freshly built DataSet, which
    ''' Xml.SaveDataSet2XmlFile writes to sNomeFile.
    ''' </summary>
    Public Function SaveContacts2XMLFile(ByVal sNomeFile As String) As Boolean
        ' Returns False when the file is not written, on any error (gContacts being Nothing
        ' included) or when the XML file cannot be saved.
        Try
            ' Sort all contacts
            SortContacts()
            ' Create a new dataset
            Dim dsRubrica As New DataSet
            ' A new DataSet is built on each save, so rows never pile up across repeated saves.
            InizializzaDataSet(dsRubrica)
            ' Add each person to the dataset
            For Each p As PERSONA_RUBRICA In gContacts
                ' One row is added per entry, in the order left by the sort above.
                AggiungiPersonaAlDataSet(p, dsRubrica)
            Next
            ' Save the xml file
            Return Xml.SaveDataSet2XmlFile(dsRubrica, sNomeFile)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the eleven fields into a string array in column order. DataRowCollection.Add with an
    ''' object array fills columns by position, so index 0 lands in Nome and index 10 in Note.
    ''' </summary>
    Private Sub AggiungiPersonaAlDataSet(ByVal p As PERSONA_RUBRICA, ByVal ds As DataSet)
        ' An upper bound of NUMERO_CAMPI_NOME_RUBRICA - 1 gives exactly eleven slots, 0 to 10.
        Dim row(NUMERO_CAMPI_NOME_RUBRICA - 1) As String
        row(0) = p.nome
        row(1) = p.cognome
        row(2) = p.indirizzo
        row(3) = p.cap
        row(4) = p.citta
        row(5) = p.provincia
        row(6) = p.telefono
        row(7) = p.cellulare
        row(8) = p.email1
        row(9) = p.email2
        row(10) = p.note

        ' The table is looked up by name, so it must already exist, which InizializzaDataSet
        ' guarantees when it is called first.
        ds.Tables("Nominativi").Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Creates the address book file only when it does not exist yet. An existing file is left as
    ''' it is and reported as True without being read or checked.
    ''' </summary>
    Public Function AddressBookCreation(ByVal sNomeRubrica As String) As Boolean
        If Not File.Exists(sNomeRubrica) Then
            Try
                ' False when CreaRubrica fails or throws.
                If Not CreaRubrica(sNomeRubrica) Then Return False
            Catch ex As Exception
                ' An exception thrown while creating the file is reported the same way as a False
                ' result from CreaRubrica.
                Return False
            End Try
            Return True
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Appends the author contact to whatever gContacts already holds, then writes the whole list.
    ''' Returns False when the file is not written.
    ''' </summary>
    Public Function CreaRubrica(ByVal sNomeFile As String) As Boolean
        ' An empty name is rejected before the list is touched, so no entry is added in that case.
        If sNomeFile = "" Then
            Return False
        End If
        ' The fixed entry is appended to whatever gContacts already holds, and it stays there even
        ' when the save below returns False. EliminaNominativoRubrica refuses to delete an entry
        ' whose first name, surname and city equal the literals used here.
        Try
            ' Add the author to the list
            AddPersonToContacts(New PERSONA_RUBRICA With {
                .nome = "Garrovel",
                .cognome = "S.r.l. Unipersonale",
                .indirizzo = "Via Esempio, 1",
                .cap = "00000",
                .citta = "Borgo Esempio",
                .provincia = "XX",
                .telefono = "0000000000",
                .cellulare = "",
                .email1 = "sviluppo@azienda.example",
                .email2 = "",
                .note = "Autore di WinLucy"
            })

            ' Save list to xml file
            If Not SaveContacts2XMLFile(sNomeFile) Then Return False

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

#End Region

#Region "FUNZIONI PROGRESSIVA"

    ''' <summary>
    ''' Collects a new contact through a fixed chain of prompts, surname first, and appends it to
    ''' the in-memory list without writing any file. The surname and first name must be non-empty,
    ''' while the other fields may be left blank. A Cancel result on a checked prompt jumps to
    ''' inserimentoAnnullato, outside the Try block. There the cancel message is shown and False is
    ''' returned without adding anything.
    ''' </summary>
    Public Function NuovoNominativoRubrica(ByVal nomeRubrica As String) As Boolean
        Dim msg As New Messaggio
        Try
            Dim sCognome As String = ""
            Dim sNome As String = ""
            Dim sIndirizzo As String = ""
            Dim sCap As String = ""
            Dim sCitta As String = ""
            Dim sProvincia As String = ""
            Dim sTelefono As String = ""
            Dim sCellulare As String = ""
            Dim sEmail1 As String = ""
            Dim sEmail2 As String = ""
            Dim sNote As String = ""

            ' Ask for the last name
            Do
                ' A new dialog is created on every pass, because the loop restarts here after an
                ' empty surname or an empty first name.
                Dim frmRichiediCognome As New Dialogs.WinlucyRichiediStringa(gsMsg_Cognome, "")
                frmRichiediCognome.ShowDialog()
                frmRichiediCognome.Text = "cognome"
                sCognome = frmRichiediCognome.Value

                ' Check if user has pressed (esc) button
                If frmRichiediCognome.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                ' Check if the lastname is empty
                If (sCognome = "") And (frmRichiediCognome.DialogResult <> DialogResult.Cancel) Then
                    msg.sLabel = gsMsg_CognomeNonPuoEssereVuoto
                    msg.ShowDialog()
                    ' Continue Do restarts from the surname prompt, which opens blank again.
                    Continue Do
                End If

                ' Ask for the first name
                Dim frmRichiediNome As New Dialogs.WinlucyRichiediStringa(gsMsg_Nome, "")
                frmRichiediNome.ShowDialog()
                sNome = frmRichiediNome.Value

                ' Check if user has pressed (esc) button
                If frmRichiediNome.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                ' Check if first name is empty
                If sNome = "" Then
                    ' After this message, control falls through to Loop. The user is then asked
                    ' for the surname again before the first name, and both prompts start blank.
                    msg.sLabel = gsMsg_NomeNonPuoEssereVuoto
                    msg.ShowDialog()
                Else
                    ' Ask for the address
                    Dim frmRichiediIndirizzo As New Dialogs.WinlucyRichiediStringa(gsMsg_Indirizzo, "")
                    frmRichiediIndirizzo.ShowDialog()
                    sIndirizzo = frmRichiediIndirizzo.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediIndirizzo.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the ZIP code
                    Dim frmRichiediCap As New Dialogs.WinlucyRichiediStringa(gsMsg_Cap, "")
                    frmRichiediCap.ShowDialog()
                    sCap = frmRichiediCap.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediCap.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the city
                    Dim frmRichiediCitta As New Dialogs.WinlucyRichiediStringa(gsMsg_Citta, "")
                    frmRichiediCitta.ShowDialog()
                    sCitta = frmRichiediCitta.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediCitta.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the provincia
                    Dim frmRichiediProvincia As New Dialogs.WinlucyRichiediStringa(gsMsg_Provincia, "")
                    frmRichiediProvincia.ShowDialog()
                    sProvincia = frmRichiediProvincia.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediProvincia.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the phone number
                    Dim frmRichiediTelefono As New Dialogs.WinlucyRichiediStringa(gsMsg_Telefono, "")
                    frmRichiediTelefono.ShowDialog()
                    sTelefono = frmRichiediTelefono.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediTelefono.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the mobile phone number
                    Dim frmRichiediCellulare As New Dialogs.WinlucyRichiediStringa(gsMsg_Cellulare, "")
                    frmRichiediCellulare.ShowDialog()
                    sCellulare = frmRichiediCellulare.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediCellulare.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the email1
                    Dim frmRichiediEmail1 As New Dialogs.WinlucyRichiediStringa(gsMsg_Email1, "")
                    frmRichiediEmail1.ShowDialog()
                    sEmail1 = frmRichiediEmail1.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediEmail1.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the email2
                    Dim frmRichiediEmail2 As New Dialogs.WinlucyRichiediStringa(gsMsg_Email2, "")
                    frmRichiediEmail2.ShowDialog()
                    sEmail2 = frmRichiediEmail2.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediEmail2.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for notes
                    Dim frmRichiediNote As New Dialogs.WinlucyRichiediStringa(gsMsg_Note, "")
                    frmRichiediNote.ShowDialog()
                    sNote = frmRichiediNote.Value

                    ' Reached once every prompt has been shown, and it is the exit that leads to
                    ' the add below. The other ways out of the loop are the cancel jumps and
                    ' exceptions.
                    Exit Do
                End If
            Loop

            ' Add the person to the gool old list
            AddPersonToContacts(New PERSONA_RUBRICA With {
                .nome = sNome,
                .cognome = sCognome,
                .indirizzo = sIndirizzo,
                .cap = sCap,
                .citta = sCitta,
                .provincia = sProvincia,
                .telefono = sTelefono,
                .cellulare = sCellulare,
                .email1 = sEmail1,
                .email2 = sEmail2,
                .note = sNote
            })
            ' Sorting right after the add means the new contact is not necessarily at the last
            ' index afterwards.
            SortContacts()

            ' All done
            msg.sLabel = sNome + " " + sCognome + gsMsg_InseritoOk
            msg.ShowDialog()
            ' True means the contact is in memory only. A separate call to SaveContacts2XMLFile is
            ' needed for it to reach the file.
            Return True

        Catch ex As Exception
            ' Any exception while prompting, adding or sorting shows the generic insertion error
            ' and returns False.
            msg.sLabel = gsMsg_ErroreInserimento
            msg.ShowDialog()
            Return False
        End Try

' This label is reached only through the GoTo statements in the prompt chain, after the Try has
' already been left.
inserimentoAnnullato:
        msg.sLabel = gsMsg_InserimentoAnnullato
        msg.ShowDialog()

        Return False
    End Function
    ''' <summary>
    ''' Runs the same prompt chain, with the same rules, as NuovoNominativoRubrica. The difference
    ''' is that the first email prompt starts filled with the email argument, so the user can keep
    ''' an address the caller already has or change it.
    ''' </summary>
    Public Function NuovoNominativoRubricaDaEmail(ByVal nomeRubrica As String, ByVal email As String) As Boolean
        Dim msg As New Messaggio
        Try
            Dim sCognome As String = ""
            Dim sNome As String = ""
            Dim sIndirizzo As String = ""
            Dim sCap As String = ""
            Dim sCitta As String = ""
            Dim sProvincia As String = ""
            Dim sTelefono As String = ""
            Dim sCellulare As String = ""
            Dim sEmail1 As String = ""
            Dim sEmail2 As String = ""
            Dim sNote As String = ""

            ' Ask for the last name
            Do
                ' The surname prompt opens blank even though an email is supplied. Only the first
                ' email prompt uses that argument.
                Dim frmRichiediCognome As New Dialogs.WinlucyRichiediStringa(gsMsg_Cognome, "")
                frmRichiediCognome.ShowDialog()
                Console.WriteLine("coiao")
                sCognome = frmRichiediCognome.Value

                ' Check if user has pressed (esc) button
                If frmRichiediCognome.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                ' Check if the lastname is empty
                If (sCognome = "") And (frmRichiediCognome.DialogResult <> DialogResult.Cancel) Then
                    msg.sLabel = gsMsg_CognomeNonPuoEssereVuoto
                    msg.ShowDialog()
                    Continue Do
                End If

                ' Ask for the first name
                Dim frmRichiediNome As New Dialogs.WinlucyRichiediStringa(gsMsg_Nome, "")
                frmRichiediNome.ShowDialog()
                sNome = frmRichiediNome.Value

                ' Check if user has pressed (esc) button
                If frmRichiediNome.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                ' Check if first name is empty
                If sNome = "" Then
                    msg.sLabel = gsMsg_NomeNonPuoEssereVuoto
                    msg.ShowDialog()
                Else
                    ' Ask for the address
                    Dim frmRichiediIndirizzo As New Dialogs.WinlucyRichiediStringa(gsMsg_Indirizzo, "")
                    frmRichiediIndirizzo.ShowDialog()
                    sIndirizzo = frmRichiediIndirizzo.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediIndirizzo.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the ZIP code
                    Dim frmRichiediCap As New Dialogs.WinlucyRichiediStringa(gsMsg_Cap, "")
                    frmRichiediCap.ShowDialog()
                    sCap = frmRichiediCap.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediCap.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the city
                    Dim frmRichiediCitta As New Dialogs.WinlucyRichiediStringa(gsMsg_Citta, "")
                    frmRichiediCitta.ShowDialog()
                    sCitta = frmRichiediCitta.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediCitta.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the provincia
                    Dim frmRichiediProvincia As New Dialogs.WinlucyRichiediStringa(gsMsg_Provincia, "")
                    frmRichiediProvincia.ShowDialog()
                    sProvincia = frmRichiediProvincia.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediProvincia.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the phone number
                    Dim frmRichiediTelefono As New Dialogs.WinlucyRichiediStringa(gsMsg_Telefono, "")
                    frmRichiediTelefono.ShowDialog()
                    sTelefono = frmRichiediTelefono.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediTelefono.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the mobile phone number
                    Dim frmRichiediCellulare As New Dialogs.WinlucyRichiediStringa(gsMsg_Cellulare, "")
                    frmRichiediCellulare.ShowDialog()
                    sCellulare = frmRichiediCellulare.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediCellulare.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the email1
                    Dim frmRichiediEmail1 As New Dialogs.WinlucyRichiediStringa(gsMsg_Email1, email)
                    ' The email parameter is only the initial text. Whatever the user leaves in
                    ' the box replaces it in sEmail1.
                    frmRichiediEmail1.ShowDialog()
                    sEmail1 = frmRichiediEmail1.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediEmail1.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for the email2
                    Dim frmRichiediEmail2 As New Dialogs.WinlucyRichiediStringa(gsMsg_Email2, "")
                    frmRichiediEmail2.ShowDialog()
                    sEmail2 = frmRichiediEmail2.Value

                    ' Check if user has pressed (esc) button
                    If frmRichiediEmail2.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato

                    ' Ask for notes
                    Dim frmRichiediNote As New Dialogs.WinlucyRichiediStringa(gsMsg_Note, "")
                    frmRichiediNote.ShowDialog()
                    sNote = frmRichiediNote.Value

                    Exit Do
                End If
            Loop

            ' Add the person to the gool old list
            AddPersonToContacts(New PERSONA_RUBRICA With {
                .nome = sNome,
                .cognome = sCognome,
                .indirizzo = sIndirizzo,
                .cap = sCap,
                .citta = sCitta,
                .provincia = sProvincia,
                .telefono = sTelefono,
                .cellulare = sCellulare,
                .email1 = sEmail1,
                .email2 = sEmail2,
                .note = sNote
            })
            ' As in NuovoNominativoRubrica, the sort may move the new contact away from the last
            ' index.
            SortContacts()

            ' All done
            msg.sLabel = sNome + " " + sCognome + gsMsg_InseritoOk
            msg.ShowDialog()
            Return True

        Catch ex As Exception
            msg.sLabel = gsMsg_ErroreInserimento
            msg.ShowDialog()
            Return False
        End Try

' This label is reached only from the cancel checks in the prompt chain, after the Try has already
' been left.
inserimentoAnnullato:
        msg.sLabel = gsMsg_InserimentoAnnullato
        msg.ShowDialog()

        Return False
    End Function

    ''' <summary>
    ''' Browses the list without changing it. Choosing a name opens an eleven-line detail view, and
    ''' closing that view returns to the name list with the same name preselected. The loop ends
    ''' through Esc or an index outside the list, both of which return False. An exception shows the
    ''' consultation error instead.
    ''' </summary>
    Public Function ConsultaRubrica(ByVal nomeRubrica As String) As Boolean
        Dim msg As New Messaggio
        If gContacts IsNot Nothing Then
            Try
                Dim iIndexPerson As Integer = -1
                Dim iCount As Integer

                Do
                    ' The form is rebuilt on each pass. Its stringhe array grows one slot per
                    ' contact through ReDim Preserve, so list position k matches gContacts(k).
                    Dim frm As New SelezionaStringaInLista()
                    frm.sLabel = gsMsg_SelezionaNome
                    Dim s As String
                    iCount = 0
                    For Each p As PERSONA_RUBRICA In gContacts
                        s = p.cognome + " " + p.nome
                        ReDim Preserve frm.stringhe(iCount)
                        frm.stringhe(iCount) = s
                        iCount += 1
                    Next
                    If iCount < 0 Then Exit Do
                    ' iIndexPerson keeps the last choice between passes. On the first pass it is
                    ' -1, which means no preselection.
                    If iIndexPerson <> -1 Then frm.iElemToSelect = iIndexPerson
                    frm.ShowDialog()
                    ' Exit if the user presses "esc"
                    If frm.escape Then Return False

                    iIndexPerson = frm.iResult
                    ' The range check ensures the result is a valid gContacts index before any
                    ' field is read.
                    If iIndexPerson >= 0 And iIndexPerson < gContacts.Count Then
                        Dim frm2 As New SelezionaStringaInLista With {
                            .sLabel = gsMsg_DatiSpazio
                        }
                        ' Eleven lines in display order: surname, first name, address, postal
                        ' code, city, province, phone, mobile, the two emails and notes. Each line
                        ' is a label constant followed by the stored value.
                        ReDim Preserve frm2.stringhe(NUMERO_CAMPI_NOME_RUBRICA - 1)
                        frm2.stringhe(0) = gsMsg_CognomeSpazio + gContacts(iIndexPerson).cognome
                        frm2.stringhe(1) = gsMsg_NomeSpazio + gContacts(iIndexPerson).nome
                        frm2.stringhe(2) = gsMsg_IndirizzoSpazio + gContacts(iIndexPerson).indirizzo
                        frm2.stringhe(3) = gsMsg_CapSpazio + gContacts(iIndexPerson).cap
                        frm2.stringhe(4) = gsMsg_CittaSpazio + gContacts(iIndexPerson).citta
                        frm2.stringhe(5) = gsMsg_ProvinciaSpazio + gContacts(iIndexPerson).provincia
                        frm2.stringhe(6) = gsMsg_TelefonoSpazio + gContacts(iIndexPerson).telefono
                        frm2.stringhe(7) = gsMsg_CellulareSpazio + gContacts(iIndexPerson).cellulare
                        frm2.stringhe(8) = gsMsg_Email1Spazio + gContacts(iIndexPerson).email1
                        frm2.stringhe(9) = gsMsg_Email2Spazio + gContacts(iIndexPerson).email2
                        frm2.stringhe(10) = gsMsg_NoteSpazio + gContacts(iIndexPerson).note

                        ' Closing the detail view goes back to the top of the loop, which rebuilds
                        ' and shows the name list again.
                        frm2.ShowDialog()
                    Else
                        Return False
                    End If
                Loop

            Catch ex As Exception
                msg.sLabel = gsMsg_ErroreConsultazione
                msg.ShowDialog()
                Return False
            End Try
        Else
            ' With gContacts Nothing, no dialog is shown and False is returned.
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the chosen address. With one address it is returned directly, and with two the user
    ''' picks one. A contact with no address shows a message and the name list reappears. Esc on the
    ''' name list or on the address choice returns an empty string.
    ''' </summary>
    Public Function RichiediEmailDaRubrica(ByVal nomeRubrica As String) As String
        Dim msg As New Messaggio
        If gContacts IsNot Nothing Then
            Try
                ' Select a person from the list
                Dim iIndexPerson As Integer

                Do
                    ' Builds the same name list as ConsultaRubrica, where position k in stringhe
                    ' is gContacts(k).
                    Dim frm As New SelezionaStringaInLista With {
                        .sLabel = gsMsg_SelezionaNome
                    }
                    Dim s As String
                    Dim iCount = 0
                    For Each p As PERSONA_RUBRICA In gContacts
                        s = p.cognome + " " + p.nome
                        ReDim Preserve frm.stringhe(iCount)
                        frm.stringhe(iCount) = s
                        iCount += 1
                    Next
                    If iCount < 0 Then Exit Do
                    frm.ShowDialog()
                    ' Exit if the user presses "esc"
                    If frm.escape Then Return ""

                    ' iResult is a position in the name list, which is also the contact's index in
                    ' gContacts.
                    iIndexPerson = frm.iResult
                    If iIndexPerson >= 0 And iIndexPerson < gContacts.Count Then
                        Dim email1 As String = gContacts(iIndexPerson).email1
                        Dim email2 As String = gContacts(iIndexPerson).email2
                        ' At least one email should be present
                        If email1 = "" And email2 = "" Then
                            ' No email available
                            msg.sLabel = gsMsg_NessunaEmailPerQuestoNome
                            ' After this message, the loop shows the name list again so the user
                            ' can pick another contact.
                            msg.ShowDialog()
                            ' Ancora una volta!
                        ElseIf email1 <> "" And email2 = "" Then
                            ' With a single non-empty address no choice is offered. Example: a
                            ' contact with email1 set and email2 empty returns email1 at once.
                            Return email1.ToString
                        ElseIf email1 = "" And email2 <> "" Then
                            Return email2.ToString
                        Else

                            ' Two email addresses

                            ' Select user email

                            Dim frm2 As New SelezionaStringaInLista With {
                                .sLabel = gsMsg_SelezionaEmail
                            }
                            ' Two fixed slots: position 0 holds the first email and position 1 the
                            ' second. sResult gives back the text of the chosen line rather than
                            ' its index.
                            ReDim frm2.stringhe(1)
                            frm2.stringhe(0) = email1
                            frm2.stringhe(1) = email2
                            frm2.ShowDialog()
                            ' USer pressed esc
                            If frm2.escape Then Return ""
                            ' Return the user email
                            Return frm2.sResult

                        End If

                    Else
                        ' A choice outside the list returns an empty string, the same value Esc
                        ' produces.
                        Return ""
                    End If
                Loop


                Return ""
            Catch ex As Exception
                ' An exception shows the consultation error and also yields an empty string.
                msg.sLabel = gsMsg_ErroreConsultazione
                msg.ShowDialog()
                Return ""
            End Try
        End If

        ' A gContacts that is Nothing also yields an empty string, without any dialog.
        Return ""
    End Function

    ''' <summary>
    ''' Edits one contact in place. The name list is shown once, the chosen entry's eleven fields
    ''' are copied into locals, and each prompt starts with the current value. The array is updated
    ''' through UpdatePersonToContacts only after the whole chain completes, so Esc on any prompt
    ''' leaves the entry unchanged. The list is neither re-sorted nor saved here.
    ''' </summary>
    Public Function ModificaRubrica(ByVal nomeRubrica As String) As Boolean
        Dim msg As New Messaggio
        If gContacts IsNot Nothing Then
            Try
                ' Select a person from the list
                Dim iIndexPerson As Integer

                ' Unlike ConsultaRubrica, the name list is built and shown only once, so a single
                ' edit ends the function.
                Dim frm As New SelezionaStringaInLista With {
                        .sLabel = gsMsg_SelezionaNome
                    }
                Dim s As String
                Dim iCount = 0
                For Each p As PERSONA_RUBRICA In gContacts
                    s = p.cognome + " " + p.nome
                    ReDim Preserve frm.stringhe(iCount)
                    frm.stringhe(iCount) = s
                    iCount += 1
                Next
                If iCount >= 0 Then
                    frm.ShowDialog()
                    ' Exit if the user presses "esc"
                    If frm.escape Then Return False

                    iIndexPerson = frm.iResult
                    ' Fields are read only after this range check, so a result outside the list
                    ' never indexes the array.
                    If iIndexPerson >= 0 And iIndexPerson < gContacts.Count Then

                        Dim sNome As String = gContacts(iIndexPerson).nome
                        Dim sCognome As String = gContacts(iIndexPerson).cognome
                        Dim sIndirizzo As String = gContacts(iIndexPerson).indirizzo
                        Dim sCAP As String = gContacts(iIndexPerson).cap
                        Dim sCitta As String = gContacts(iIndexPerson).citta
                        Dim sProvincia As String = gContacts(iIndexPerson).provincia
                        Dim sTelefono As String = gContacts(iIndexPerson).telefono
                        Dim sCellulare As String = gContacts(iIndexPerson).cellulare
                        Dim sEmail1 As String = gContacts(iIndexPerson).email1
                        Dim sEmail2 As String = gContacts(iIndexPerson).email2
                        Dim sNote As String = gContacts(iIndexPerson).note

                        ' Ask for the last name
                        Do
                            Dim frmRichiediCognome As New Dialogs.WinlucyRichiediStringa(gsMsg_Cognome, sCognome)
                            ' Here the cancel check comes before Value is read. A cancelled prompt
                            ' jumps away before its value is used.
                            frmRichiediCognome.ShowDialog()
                            ' Check if user has pressed (esc) button
                            If frmRichiediCognome.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                            sCognome = frmRichiediCognome.Value

                            ' Check if the lastname is empty
                            If (sCognome = "") And (frmRichiediCognome.DialogResult <> DialogResult.Cancel) Then
                                msg.sLabel = gsMsg_CognomeNonPuoEssereVuoto
                                msg.ShowDialog()
                                Continue Do
                            End If

                            ' Ask for the first name
                            Dim frmRichiediNome As New Dialogs.WinlucyRichiediStringa(gsMsg_Nome, sNome)
                            frmRichiediNome.ShowDialog()
                            ' Check if user has pressed (esc) button
                            If frmRichiediNome.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                            sNome = frmRichiediNome.Value
                            ' Check if first name is empty
                            If sNome = "" Then
                                ' As in the add flow, an empty first name loops back to the
                                ' surname prompt. That prompt is now prefilled with the surname
                                ' already entered, and the first-name prompt opens with the
                                ' emptied value.
                                msg.sLabel = gsMsg_NomeNonPuoEssereVuoto
                                msg.ShowDialog()
                            Else
                                ' Ask for the address
                                Dim frmRichiediIndirizzo As New Dialogs.WinlucyRichiediStringa(gsMsg_Indirizzo, sIndirizzo)
                                frmRichiediIndirizzo.ShowDialog()
                                ' Check if user has pressed (esc) button
                                If frmRichiediIndirizzo.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                                sIndirizzo = frmRichiediIndirizzo.Value

                                ' Ask for the ZIP code
                                Dim frmRichiediCap As New Dialogs.WinlucyRichiediStringa(gsMsg_Cap, sCAP, Dialogs.WinlucyRichiediStringa.InputType.Numeri)
                                ' The postal code, phone and mobile prompts pass InputType.Numeri
                                ' to the dialog, and the two email prompts pass InputType.Email.
                                ' The add functions pass no input type.
                                frmRichiediCap.ShowDialog()
                                ' Check if user has pressed (esc) button
                                If frmRichiediCap.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                                sCAP = frmRichiediCap.Value

                                ' Ask for the city
                                Dim frmRichiediCitta As New Dialogs.WinlucyRichiediStringa(gsMsg_Citta, sCitta)
                                frmRichiediCitta.ShowDialog()
                                ' Check if user has pressed (esc) button
                                If frmRichiediCitta.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                                sCitta = frmRichiediCitta.Value
                                ' Ask for the provincia
                                Dim frmRichiediProvincia As New Dialogs.WinlucyRichiediStringa(gsMsg_Provincia, sProvincia)
                                frmRichiediProvincia.ShowDialog()
                                ' Check if user has pressed (esc) button
                                If frmRichiediProvincia.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                                sProvincia = frmRichiediProvincia.Value

                                ' Ask for the phone number
                                Dim frmRichiediTelefono As New Dialogs.WinlucyRichiediStringa(gsMsg_Telefono, sTelefono, Dialogs.WinlucyRichiediStringa.InputType.Numeri)
                                frmRichiediTelefono.ShowDialog()
                                ' Check if user has pressed (esc) button
                                If frmRichiediTelefono.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                                sTelefono = frmRichiediTelefono.Value
                                ' Ask for the mobile phone number
                                Dim frmRichiediCellulare As New Dialogs.WinlucyRichiediStringa(gsMsg_Cellulare, sCellulare, Dialogs.WinlucyRichiediStringa.InputType.Numeri)
                                frmRichiediCellulare.ShowDialog()
                                ' Check if user has pressed (esc) button
                                If frmRichiediCellulare.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                                sCellulare = frmRichiediCellulare.Value
                                ' Ask for the email1
                                Dim frmRichiediEmail1 As New Dialogs.WinlucyRichiediStringa(gsMsg_Email1, sEmail1, Dialogs.WinlucyRichiediStringa.InputType.Email)
                                frmRichiediEmail1.ShowDialog()
                                ' Check if user has pressed (esc) button
                                If frmRichiediEmail1.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                                sEmail1 = frmRichiediEmail1.Value

                                ' Ask for the email2
                                Dim frmRichiediEmail2 As New Dialogs.WinlucyRichiediStringa(gsMsg_Email2, sEmail2, Dialogs.WinlucyRichiediStringa.InputType.Email)
                                frmRichiediEmail2.ShowDialog()
                                ' Check if user has pressed (esc) button
                                If frmRichiediEmail2.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                                sEmail2 = frmRichiediEmail2.Value

                                ' Ask for notes
                                Dim frmRichiediNote As New Dialogs.WinlucyRichiediStringa(gsMsg_Note, sNote)
                                frmRichiediNote.ShowDialog()
                                ' Check if user has pressed (esc) button
                                If frmRichiediNote.DialogResult = DialogResult.Cancel Then GoTo inserimentoAnnullato
                                ' Unlike the add functions, the notes prompt here is also checked
                                ' for Cancel, so every field can abort the edit.
                                sNote = frmRichiediNote.Value

                                Exit Do
                            End If
                        Loop

                        ' Update the contact list
                        UpdatePersonToContacts(New PERSONA_RUBRICA With {
                    .nome = sNome,
                    .cognome = sCognome,
                    .indirizzo = sIndirizzo,
                    .cap = sCAP,
                    .citta = sCitta,
                    .provincia = sProvincia,
                    .telefono = sTelefono,
                    .cellulare = sCellulare,
                    .email1 = sEmail1,
                    .email2 = sEmail2,
                    .note = sNote
                }, iIndexPerson)

                        ' All done
                        msg.sLabel = sNome + " " + sCognome + gsMsg_ModificaOk
                        msg.ShowDialog()
                        ' The entry keeps the same index, since no sort follows the update.
                        Return True

                    End If
                End If


            Catch ex As Exception
                ' An exception shows the modification error and returns False. It can happen
                ' before the update, so the entry may be left as it was.
                msg.sLabel = gsMsg_ErroreModifica
                msg.ShowDialog()
                Return False
            End Try

        End If

        ' Reached when gContacts is Nothing or when the chosen index is outside the list. Neither
        ' case changes anything.
        Return True

' This label is reached only from the cancel checks in the prompt chain, after the Try has been
' left, and returns False.
inserimentoAnnullato:
        msg.sLabel = gsMsg_ModificaAnnullata
        msg.ShowDialog()

        Return False
    End Function


    ''' <summary>
    ''' Deletes one contact after a yes/no confirmation that shows the chosen name. Only a result
    ''' equal to gsMsg_Si deletes, Esc on the confirmation returns False silently, and any other
    ''' answer shows the cancel message. The fixed entry written by CreaRubrica is refused. The
    ''' deletion affects the in-memory list only.
    ''' </summary>
    Public Function EliminaNominativoRubrica(ByVal nomeRubrica As String) As Boolean
        Dim msg As New Messaggio
        If gContacts IsNot Nothing Then
            Try
                ' Select a person from the list
                Dim iIndexPerson As Integer

                Dim frm As New SelezionaStringaInLista With {
                        .sLabel = gsMsg_SelezionaNome
                    }
                Dim s As String
                Dim iCount As Integer = 0
                For Each p As PERSONA_RUBRICA In gContacts
                    s = p.cognome + " " + p.nome
                    ReDim Preserve frm.stringhe(iCount)
                    frm.stringhe(iCount) = s
                    iCount += 1
                Next
                If iCount >= 0 Then
                    frm.ShowDialog()

                    ' A negative result skips the deletion and falls through to Return True at the
                    ' end.
                    iIndexPerson = frm.iResult
                    If iIndexPerson >= 0 Then

                        Dim sNome As String = gContacts(iIndexPerson).nome
                        Dim sCognome As String = gContacts(iIndexPerson).cognome
                        ' Only three fields are copied: the first name and surname for the
                        ' messages, and the city for the protected-entry check below.
                        Dim sCitta As String = gContacts(iIndexPerson).citta

                        ' Check the author's contact
                        If (sNome = "Garrovel") And (sCognome = "S.r.l. Unipersonale") And (sCitta = "Borgo Esempio") Then
                            ' This entry is identified by its first name, surname and city
                            ' matching the literals CreaRubrica uses, so an edited copy of it no
                            ' longer matches.
                            msg.sLabel = gsMsg_NonPuoiEliminarmi
                            msg.ShowDialog()
                            Return False
                        End If
                        Dim sNominativo As New SiNo With {
                            .sLabel = gsMsg_Eliminare + sNome + " " + sCognome + "?"
                        }
                        ' The SiNo dialog reports the answer as text in sResult, which is compared
                        ' with gsMsg_Si below.
                        sNominativo.ShowDialog()

                        ' Check if the user has canceled the operation
                        If sNominativo.escape Then Return False

                        ' The user is wiling to delete this contact from the list
                        If sNominativo.sResult = gsMsg_Si Then
                            ' Delete the contact from the list
                            DeletePersonFromContacts(iIndexPerson)

                            ' All done
                            msg.sLabel = sNome + " " + sCognome + gsMsg_EliminazioneOk
                            ' DeletePersonFromContacts shifts later entries down, so indices any
                            ' caller held for those entries now point one place earlier.
                            msg.ShowDialog()

                            Return True

                        Else
                            msg.sLabel = gsMsg_ModificaAnnullata
                            msg.ShowDialog()
                            Return False
                        End If

                    End If
                End If
            Catch ex As Exception
                msg.sLabel = gsMsg_ErroreModifica
                msg.ShowDialog()
                Return False
            End Try
        End If

        ' Reached when gContacts is Nothing or no contact was chosen. No change is made in either
        ' case.
        Return True
    End Function


#End Region

#Region "FUNZIONI RICERCA"

    ''' <summary>
    ''' Searches the list by first name, surname, city or free text, with the search type chosen
    ''' from TipoRicercaRubrica. The matches are shown as a list, and picking one opens that
    ''' contact's detail view. Matching is a case-insensitive substring test. When nothing matches,
    ''' a not-found message appears and control jumps back into the matching Case label, so the
    ''' prompt reappears with the previous text.
    ''' </summary>
    Public Function RicercaInRubrica(ByVal nomeRubrica As String) As Boolean
        Dim sNome As String = ""
        Dim sCognome As String = ""
        Dim sCitta As String = ""
        Dim sTestoLibero As String = ""
        Dim iTipoRicerca As Integer = 0
        Dim msgr As New Messaggio

        ' Nella lista variabile "ricerca" ricerco per le varie opzioni
        ' Scelgo il tipo di ricerca
        Dim frmSelStr As New SelezionaStringaInLista With {
            .sLabel = gsMsg_RicercaPerDuePunti
        }
        ' The search types are copied into the selection list one slot at a time, keeping their
        ' order in TipoRicercaRubrica.
        Dim iIndexToSearch As Integer = 0
        For Each s As String In TipoRicercaRubrica
            ReDim Preserve frmSelStr.stringhe(iIndexToSearch)
            frmSelStr.stringhe(iIndexToSearch) = s
            iIndexToSearch += 1
        Next
        frmSelStr.ShowDialog()
        ' La ricerca e' stata annullata
        If frmSelStr.escape Then Return False

        ' The position in TipoRicercaRubrica selects the case below: 0 is first name, 1 is surname,
        ' 2 is city and 3 is free text. Reordering that list changes the meaning of each case.
        iTipoRicerca = frmSelStr.iResult

        ' Each Case asks for one search string and repeats its own prompt through a label until
        ' the string is non-empty. Those labels are also the targets of the not-found jumps
        ' further down.
        Select Case iTipoRicerca
            Case 0

' This label is also reached from the not-found branch, with sNome still holding the failed text,
' which becomes the prompt's initial value.
NomeNonVuoto:
                Dim frmRichiediStringa0 As New Dialogs.WinlucyRichiediStringa(gsMsg_NomeSpazio, sNome)
                frmRichiediStringa0.ShowDialog()
                If frmRichiediStringa0.DialogResult = DialogResult.Cancel Then Return False
                sNome = frmRichiediStringa0.Value
                If sNome = "" Then
                    msgr.sLabel = gsMsg_NomeNonPuoEssereVuoto
                    msgr.ShowDialog()
                    GoTo NomeNonVuoto
                End If
            Case 1
CognomeNonVuoto:
                Dim frmRichiediStringa1 As New Dialogs.WinlucyRichiediStringa(gsMsg_CognomeSpazio, sCognome)
                frmRichiediStringa1.ShowDialog()
                If frmRichiediStringa1.DialogResult = DialogResult.Cancel Then Return False
                sCognome = frmRichiediStringa1.Value
                If sCognome = "" Then
                    msgr.sLabel = gsMsg_CognomeNonPuoEssereVuoto
                    msgr.ShowDialog()
                    GoTo CognomeNonVuoto
                End If
            Case 2
CittaNonVuoto:
                Dim frmRichiediStringa2 As New Dialogs.WinlucyRichiediStringa(gsMsg_CittaSpazio, sCitta)
                frmRichiediStringa2.ShowDialog()
                If frmRichiediStringa2.DialogResult = DialogResult.Cancel Then Return False
                sCitta = frmRichiediStringa2.Value
                If sCitta = "" Then
                    msgr.sLabel = gsMsg_CittaNonPuoEssereVuoto
                    msgr.ShowDialog()
                    GoTo CittaNonVuoto
                End If
            Case 3
TestoNonVuoto3:
                Dim frmRichiediStringa3 As New Dialogs.WinlucyRichiediStringa(gsMsg_TestoSpazio, sTestoLibero)
                frmRichiediStringa3.ShowDialog()
                If frmRichiediStringa3.DialogResult = DialogResult.Cancel Then Return False
                sTestoLibero = frmRichiediStringa3.Value
                If sTestoLibero = "" Then
                    msgr.sLabel = gsMsg_StringaVuotaNonValida
                    msgr.ShowDialog()
                    GoTo TestoNonVuoto3
                End If
            ' Any other index asks for nothing. The loop then finds no match, none of the
            ' not-found branches apply, and the function leaves through Exit Do with True.
            Case Else


        End Select

        ' The search runs only when the list exists. With gContacts Nothing, the function returns
        ' False after the prompt has been answered.
        If gContacts IsNot Nothing Then
            Try
                ' The list is not empty, let's try to search something
                Dim iIndexPerson As Integer = -1
                ' The results form is created once, outside the loop, and its list is refilled
                ' from index 0 on each pass. The matches do not change between passes, so the
                ' array keeps the same size.
                Dim frmRisultati As New SelezionaStringaInLista With {
                    .sLabel = gsMsg_SelezionaNome
                }
                Do
                    ' And binds more tightly than Or in the test below, so each search type checks
                    ' only its own field. The unused search strings stay empty, and their Contains
                    ' calls still run because And does not short-circuit, but the type test keeps
                    ' them from making the condition true.
                    Dim iFrmCount As Integer = 0
                    ' Create an array which contains all the person that match the research
                    Dim piPersonsFound() As Integer = Nothing
                    Dim iCount As Integer = 0
                    ' For each person in gContacts array
                    For Each p As PERSONA_RUBRICA In gContacts
                        ' Show the contact if a match is found
                        If ((iTipoRicerca = 0) And p.nome.ToLower.Contains(sNome.ToLower) Or
                               ((iTipoRicerca = 1) And p.cognome.ToLower.Contains(sCognome.ToLower)) Or
                               ((iTipoRicerca = 2) And p.citta.ToLower.Contains(sCitta.ToLower))) Then
                            Dim S As String = p.cognome + " " + p.nome
                            ReDim Preserve frmRisultati.stringhe(iFrmCount)
                            frmRisultati.stringhe(iFrmCount) = S
                            ReDim Preserve piPersonsFound(iFrmCount)
                            piPersonsFound(iFrmCount) = iCount
                            iFrmCount += 1
                        ElseIf (iTipoRicerca = 3) Then
                            ' Free text is compared against all eleven fields, both sides lowered
                            ' first. For example, "roma" matches a contact whose city is stored as
                            ' "Roma" or whose note contains that word.
                            If p.nome.ToLower.Contains(sTestoLibero.ToLower) Or
                               p.cognome.ToLower.Contains(sTestoLibero.ToLower) Or
                               p.cap.ToLower.Contains(sTestoLibero.ToLower) Or
                               p.cellulare.ToLower.Contains(sTestoLibero.ToLower) Or
                               p.citta.ToLower.Contains(sTestoLibero.ToLower) Or
                               p.email1.ToLower.Contains(sTestoLibero.ToLower) Or
                               p.email2.ToLower.Contains(sTestoLibero.ToLower) Or
                               p.indirizzo.ToLower.Contains(sTestoLibero.ToLower) Or
                               p.note.ToLower.Contains(sTestoLibero.ToLower) Or
                               p.provincia.ToLower.Contains(sTestoLibero.ToLower) Or
                               p.telefono.ToLower.Contains(sTestoLibero.ToLower) Then
                                Dim S As String = p.cognome + " " + p.nome
                                ReDim Preserve frmRisultati.stringhe(iFrmCount)
                                frmRisultati.stringhe(iFrmCount) = S
                                ReDim Preserve piPersonsFound(iFrmCount)
                                piPersonsFound(iFrmCount) = iCount
                                iFrmCount += 1
                            End If
                        End If
                        ' Incremented for every contact, matched or not, so it always equals the
                        ' index of p in gContacts.
                        iCount += 1
                    Next

                    ' Check if the search produced any result
                    If iFrmCount > 0 Then
                        ' Display a list of person that match the research
                        If iIndexPerson <> -1 Then frmRisultati.iElemToSelect = iIndexPerson
                        ' iIndexPerson is a position in the match list, not in gContacts. It is
                        ' reused to preselect the last pick when the list reappears after the
                        ' detail view.
                        frmRisultati.ShowDialog()
                        ' Exit if the user presses "esc"
                        If frmRisultati.escape Then Return False

                        iIndexPerson = frmRisultati.iResult

                        If iIndexPerson >= 0 Then
                            Dim frm2 As New SelezionaStringaInLista() With {
                                .sLabel = gsMsg_DatiSpazio
                            }
                            ReDim Preserve frm2.stringhe(NUMERO_CAMPI_NOME_RUBRICA - 1)
                            ' piPersonsFound converts the picked line back to a gContacts index
                            ' before any field is read.
                            frm2.stringhe(0) = gsMsg_CognomeSpazio + gContacts(piPersonsFound(iIndexPerson)).cognome
                            frm2.stringhe(1) = gsMsg_NomeSpazio + gContacts(piPersonsFound(iIndexPerson)).nome
                            frm2.stringhe(2) = gsMsg_IndirizzoSpazio + gContacts(piPersonsFound(iIndexPerson)).indirizzo
                            frm2.stringhe(3) = gsMsg_CapSpazio + gContacts(piPersonsFound(iIndexPerson)).cap
                            frm2.stringhe(4) = gsMsg_CittaSpazio + gContacts(piPersonsFound(iIndexPerson)).citta
                            frm2.stringhe(5) = gsMsg_ProvinciaSpazio + gContacts(piPersonsFound(iIndexPerson)).provincia
                            frm2.stringhe(6) = gsMsg_TelefonoSpazio + gContacts(piPersonsFound(iIndexPerson)).telefono
                            frm2.stringhe(7) = gsMsg_CellulareSpazio + gContacts(piPersonsFound(iIndexPerson)).cellulare
                            frm2.stringhe(8) = gsMsg_Email1Spazio + gContacts(piPersonsFound(iIndexPerson)).email1
                            frm2.stringhe(9) = gsMsg_Email2Spazio + gContacts(piPersonsFound(iIndexPerson)).email2
                            frm2.stringhe(10) = gsMsg_NoteSpazio + gContacts(piPersonsFound(iIndexPerson)).note

                            frm2.ShowDialog()
                        Else
                            ' A negative result from the results list ends the search with False.
                            iIndexPerson = -1
                            Return False
                        End If

                    Else
                        ' se il conto è 0 allora non avrò popolato la lista dei contatti trovati per cui devo mettere un avviso che dice: " Non è stato trovato nulla "
                        Dim sMsg As String = ""
                        ' Each not-found branch shows a message built from the search text and
                        ' jumps back to its Case label, leaving the Try block. The prompt, the
                        ' check on gContacts and the search then all run again.
                        If iTipoRicerca = 0 Then
                            sMsg = gsMsg_Nome + " " + sNome + gsMsg_NonTrovato
                            msgr.sLabel = sMsg
                            msgr.ShowDialog()
                            GoTo NomeNonVuoto
                        End If
                        If iTipoRicerca = 1 Then
                            sMsg = gsMsg_Cognome + " " + sCognome + gsMsg_NonTrovato
                            msgr.sLabel = sMsg
                            msgr.ShowDialog()
                            GoTo CognomeNonVuoto
                        End If
                        If iTipoRicerca = 2 Then
                            sMsg = gsMsg_Citta + " " + sCitta + gsMsg_NonTrovato
                            msgr.sLabel = sMsg
                            msgr.ShowDialog()
                            GoTo CittaNonVuoto
                        End If
                        If iTipoRicerca = 3 Then
                            sMsg = sTestoLibero + gsMsg_NonTrovato
                            msgr.sLabel = sMsg
                            msgr.ShowDialog()
                            GoTo TestoNonVuoto3
                        End If
                        ' Reached only when no match was found and the search type is outside 0 to
                        ' 3.
                        Exit Do
                    End If

                Loop

            Catch ex As Exception
                ' An exception during the search or the detail view shows the consultation error
                ' and returns False.
                msgr.sLabel = gsMsg_ErroreConsultazione
                msgr.ShowDialog()
                Return False
            End Try
        Else
            Return False
        End If

        ' This return is reached only after the Exit Do above, because every other path out of the
        ' loop returns directly.
        Return True
    End Function

#End Region
End Module
