' Saves groups of module-level settings, each group to its own binary file, and reads back a name,
' surname and email triple. Every save function follows the same sequence: delete any existing
' file, create a new one, write the group's values in a fixed order with a BinaryWriter, then
' close it. Each returns True when all steps complete and False when any of them throws. The file
' format has no field names or markers, so the order and types of the writes are the whole layout.
' Small helpers report whether an account file exists and map a colour-combination index to three
' colours.
Imports Microsoft.Win32
Imports System.IO


Partial Module Common


    'settaggi generali


    'settaggi di voce

    'settaggi di braille
    'variabile per segnalare il cursore Braille

    'settaggio di tastiera 


    ' Setting di colori

    'settaggi del font

    'setting di NVDA

    'Settaggi generali
    Public Function SaveOtherSettings(ByVal nomefile As String) As Boolean
        ' f starts as Nothing so the Catch block can tell whether the writer was ever created
        ' before it tries to close it.
        Dim f As BinaryWriter = Nothing
        'DATA
        SaveOtherSettings = True
        Try
            If (File.Exists(nomefile)) Then
                File.Delete(nomefile)
            End If

            ' FileMode.CreateNew throws if the file already exists. The delete just above makes
            ' that case impossible in normal use, so an exception here means the path or its
            ' permissions are the problem.
            Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            f = New BinaryWriter(fs)

            ' Write picks its overload from the static type of each variable, so changing a
            ' setting's declared type changes the bytes in the file and the layout a reader must
            ' follow.
            f.Write(bFullScreen)
            f.Write(bLockWindowsTopMost)
            f.Write(bMenuRidottiPerLaScuola)
            ' Close flushes the writer and closes the FileStream underneath it, which is what
            ' commits the data to disk.
            f.Close()
        Catch ex As Exception
            ' The handle is released on failure as well. Any values written before the exception
            ' stay in the file, and the function reports False.
            If Not f Is Nothing Then
                f.Close()
            End If
            SaveOtherSettings = False
        End Try
    End Function

    ' SaveCharSettings
    Public Function SaveCharSettings(ByVal nomefile As String) As Boolean
        Dim f As BinaryWriter = Nothing
        'DATA
        SaveCharSettings = True
        Try
            If (File.Exists(nomefile)) Then
                File.Delete(nomefile)
            End If

            Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            f = New BinaryWriter(fs)

            ' Whatever giCharSize holds is converted to its String form. The file therefore holds
            ' a length-prefixed string, not a raw number, and must be read back with ReadString.
            Dim strValue As String = giCharSize
            'Impostazioni di carattere
            f.Write(strValue)
            f.Close()
        Catch ex As Exception
            If Not f Is Nothing Then
                f.Close()
            End If
            SaveCharSettings = False
        End Try
    End Function

    ' Nvda
    Public Function SaveNVDASettings(ByVal nomefile As String) As Boolean
        Dim f As BinaryWriter = Nothing
        'DATA
        SaveNVDASettings = True
        Try
            If (File.Exists(nomefile)) Then
                File.Delete(nomefile)
            End If

            Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            f = New BinaryWriter(fs)

            ' As with the character size, disableNVDA is stored through its String conversion, not
            ' its own type.
            Dim strValue As String = disableNVDA
            f.Write(strValue)
            f.Close()
        Catch ex As Exception
            If Not f Is Nothing Then
                f.Close()
            End If
            SaveNVDASettings = False
        End Try
    End Function


    ' SaveEmailSettings
    Public Function SaveEmailSettings(ByVal nomefile As String) As Boolean
        Dim f As BinaryWriter = Nothing
        'DATA
        SaveEmailSettings = True
        Try
            If (File.Exists(nomefile)) Then
                File.Delete(nomefile)
            End If

            Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            f = New BinaryWriter(fs)

            ' This file holds one value, so its size depends only on the declared type of
            ' gModalitaPostaElettronicaSemplificata.
            f.Write(gModalitaPostaElettronicaSemplificata)
            f.Close()
        Catch ex As Exception
            If Not f Is Nothing Then
                f.Close()
            End If
            SaveEmailSettings = False
        End Try
    End Function

    ' SaveColorsSettings
    Public Function SaveColorsSettings(ByVal nomefile As String) As Boolean
        Dim f As BinaryWriter = Nothing
        'DATA
        SaveColorsSettings = True
        Try
            If (File.Exists(nomefile)) Then
                File.Delete(nomefile)
            End If

            Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            f = New BinaryWriter(fs)

            ' Only the index is stored here; the colours themselves are rebuilt by
            ' GetColorsFromCombination.
            f.Write(giCurrentColorCombination)
            f.Close()
        Catch ex As Exception
            If Not f Is Nothing Then
                f.Close()
            End If
            SaveColorsSettings = False
        End Try
    End Function

    ' SaveKeyboardSettings
    Public Function SaveKeyboardSettings(ByVal nomefile As String) As Boolean
        Dim f As BinaryWriter = Nothing
        'DATA
        SaveKeyboardSettings = True
        Try
            If (File.Exists(nomefile)) Then
                File.Delete(nomefile)
            End If

            Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            f = New BinaryWriter(fs)

            ' The keyboard file carries this single value and nothing else.
            f.Write(blockWindowsKeys)
            f.Close()
        Catch ex As Exception
            If Not f Is Nothing Then
                f.Close()
            End If
            SaveKeyboardSettings = False
        End Try
    End Function

    ' SaveSpeechSettings
    Public Function SaveSpeechSettings(ByVal nomefile As String) As Boolean
        Dim f As BinaryWriter = Nothing
        'DATA
        SaveSpeechSettings = True
        Try
            If (File.Exists(nomefile)) Then
                File.Delete(nomefile)
            End If

            Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            f = New BinaryWriter(fs)

            '***************************************************************
            '*                               Sintesi                       *
            '***************************************************************
            f.Write(useSpeech)
            ' Six values follow one another with no separators. Inserting or reordering a write
            ' shifts every later field for whoever reads the file.
            f.Write(nomeSintesi)
            f.Write(echoCarattere)
            f.Write(echoParola)
            f.Write(volumeSintesi)
            f.Write(velocitaSintesi)

            f.Close()
        Catch ex As Exception
            If Not f Is Nothing Then
                f.Close()
            End If
            SaveSpeechSettings = False
        End Try
    End Function

    Public Function SaveBrailleSettings(ByVal nomefile As String) As Boolean
        Dim f As BinaryWriter = Nothing
        'DATA
        SaveBrailleSettings = True
        Try
            If (File.Exists(nomefile)) Then
                File.Delete(nomefile)
            End If

            Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            f = New BinaryWriter(fs)

            f.Write(useBraille)
            f.Write(tipoRigaBraille)
            ' The eight Braille values are written back to back, so their positions are fixed: the
            ' length comes third and the startup search flag comes last.
            f.Write(lenRigaBraille)
            f.Write(commPort)
            f.Write(portType)
            f.Write(cursorBrailleBlinking)
            f.Write(brailleType)
            f.Write(DisableSearchBrailleAtStartup)
            f.Close()
        Catch ex As Exception
            If Not f Is Nothing Then
                f.Close()
            End If
            SaveBrailleSettings = False
        End Try
    End Function


    Public Function SaveFoldersSettings(ByVal nomefile As String) As Boolean
        Dim f As BinaryWriter = Nothing
        'DATA
        SaveFoldersSettings = True
        Try
            If (File.Exists(nomefile)) Then
                File.Delete(nomefile)
            End If

            Dim fs As New FileStream(nomefile, FileMode.CreateNew, FileAccess.ReadWrite)
            f = New BinaryWriter(fs)

            ' The three folder paths must be set, because a Nothing string makes Write throw and
            ' the save return False.
            f.Write(gsCartellaDocumenti)
            f.Write(gsCartellaMusica)
            f.Write(gsCartellaImmagini)

            f.Close()
        Catch ex As Exception
            If Not f Is Nothing Then
                f.Close()
            End If
            SaveFoldersSettings = False
        End Try
    End Function


    ''' <summary>
    ''' Only the presence of the file is checked. An empty or unreadable account file still counts
    ''' as defined.
    ''' </summary>
    Function Account1Definito() As Boolean
        If (File.Exists(NOMEFILE_ACCOUNT1)) Then
            Account1Definito = True
        Else
            Account1Definito = False
        End If
    End Function

    ''' <summary>
    ''' Same existence test as Account1Definito, applied to NOMEFILE_ACCOUNT2.
    ''' </summary>
    Function Account2Definito() As Boolean
        If (File.Exists(NOMEFILE_ACCOUNT2)) Then
            Account2Definito = True
        Else
            Account2Definito = False
        End If
    End Function

    ''' <summary>
    ''' Same existence test, applied to NOMEFILE_ACCOUNTWL.
    ''' </summary>
    Function AccountWLDefinito() As Boolean
        If (File.Exists(NOMEFILE_ACCOUNTWL)) Then
            AccountWLDefinito = True
        Else
            AccountWLDefinito = False
        End If
    End Function

    ' SaveNomeCognome
    Public Function SaveNomeCognome(ByVal n As String, ByVal c As String, ByVal email As String, ByVal nf As String) As Boolean
        ' Writes the three strings to the file nf in the order name, surname, email.
        ' LoadNomeCognomeEmail expects exactly this order.
        Dim f As BinaryWriter = Nothing
        'DATA
        SaveNomeCognome = True
        Try
            If (File.Exists(nf)) Then
                File.Delete(nf)
            End If

            Dim fs As New FileStream(nf, FileMode.CreateNew, FileAccess.ReadWrite)
            f = New BinaryWriter(fs)

            ' BinaryWriter.Write(String) throws on Nothing, so a Nothing argument makes the save
            ' return False. Any strings written before it remain in the file.
            f.Write(n)
            f.Write(c)
            f.Write(email)
            f.Close()
        Catch ex As Exception
            If Not f Is Nothing Then
                f.Close()
            End If
            SaveNomeCognome = False
        End Try
    End Function

    ' LoadNomeCognomeEmail
    Public Function LoadNomeCognomeEmail(ByRef n As String, ByRef c As String, ByRef email As String, ByVal nf As String) As Boolean
        ' Reads back the strings written by SaveNomeCognome through the ByRef parameters. It
        ' returns False when the file is missing or unreadable.
        Dim f As BinaryReader = Nothing
        'DATA
        LoadNomeCognomeEmail = True
        Try
            If Not File.Exists(nf) Then
                ' When the file is missing, the function returns before touching n, c or email, so
                ' the caller's values stay as they were.
                Return False
            End If

            Dim fs As New FileStream(nf, FileMode.Open, FileAccess.Read)
            f = New BinaryReader(fs)

            ' Name and surname are assigned as they are read. If reading the surname fails, n has
            ' already been changed even though the function returns False.
            n = f.ReadString()
            c = f.ReadString()
            ' The email is optional. A file holding only two strings still loads successfully,
            ' with email set to an empty string instead of failing the whole read.
            Try
                email = f.ReadString()
            Catch ex As Exception
                email = ""
            End Try
            f.Close()
        Catch ex As Exception
            If Not f Is Nothing Then
                f.Close()
            End If
            LoadNomeCognomeEmail = False
        End Try
    End Function


    ''' <summary>
    ''' Maps an index from 0 to 9 to a first colour (fc), a second colour (bc) and a third colour
    ''' (ec). Indices come in pairs that swap the first two colours: 2 gives Yellow on Black, and 3
    ''' gives Black on Yellow. In every case shown, ec equals bc. Any other index matches no Case,
    ''' so all three ByRef colours keep whatever values the caller passed in.
    ''' </summary>
    Public Sub GetColorsFromCombination(combinazione As Integer, ByRef fc As Color, ByRef bc As Color, ByRef ec As Color)
        Select Case combinazione
            Case 0
                fc = Color.White
                bc = Color.Black
                ec = Color.Black
            Case 1
                fc = Color.Black
                bc = Color.White
                ec = Color.White
            Case 2
                fc = Color.Yellow
                bc = Color.Black
                ec = Color.Black
            Case 3
                fc = Color.Black
                bc = Color.Yellow
                ec = Color.Yellow
            Case 4
                fc = Color.Green
                bc = Color.Black
                ec = Color.Black
            Case 5
                fc = Color.Black
                bc = Color.Green
                ec = Color.Green
            Case 6
                fc = Color.LightBlue
                bc = Color.Black
                ec = Color.Black
            Case 7
                fc = Color.Black
                bc = Color.LightBlue
                ec = Color.LightBlue
            Case 8
                fc = Color.LightPink
                bc = Color.Black
                ec = Color.Black
            Case 9
                fc = Color.Black
                bc = Color.LightPink
                ec = Color.LightPink
        End Select
    End Sub

End Module
