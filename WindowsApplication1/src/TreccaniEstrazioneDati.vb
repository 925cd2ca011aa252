''' <summary>
''' Turns a folder tree of per-entry dictionary files into tab-separated text files and derived
''' files, through separate calls made in a fixed order. ExtractWordsAndMeaningFromXMLFiles2TXTFiles
''' reads each source file under the lettered subfolders and appends one "title&lt;TAB&gt;content"
''' line to the matching letter file in CARTELLA_TRECCANI. CreaUnicoFileVocabolario then joins those
''' letter files, A to Z, into one file, and CriptaFileUnicoVocabolario encrypts that file line by
''' line. EliminaFonetica reads the same letter files and writes copies with RemovePhonetic applied
''' to every line. The steps share only the folder and file-name fields and pass data through files;
''' every writer appends, so running a step twice duplicates its output unless the old files are
''' deleted first.
''' </summary>
Module TreccaniEstrazioneDati
    ''' <summary>
    ''' Holds the per-letter text files and the encrypted result, and later steps read from it, so
    ''' the extraction step must run before them.
    ''' </summary>
    Private CARTELLA_TRECCANI = CARTELLA_DOCUMENTI_PERSONALI & "\Winlucy\Treccani"
    ''' <summary>
    ''' Output folder for the letter files after RemovePhonetic.
    ''' </summary>
    Private CARTELLA_TRECCANI_NO_PHONETIC = CARTELLA_DOCUMENTI_PERSONALI & "\Winlucy\Treccani_SENZA_FONETICA"
    ''' <summary>
    ''' Output folder for the single joined file, created by CreaUnicoFileVocabolario.
    ''' </summary>
    Private CARTELLA_TRECCANI_FILE_UNICO = CARTELLA_DOCUMENTI_PERSONALI & "\Winlucy\Treccani_FILE_UNICO"

    ''' <summary>
    ''' The merge step writes this file and the encryption step reads it.
    ''' </summary>
    Dim sNomeFileVocabolarioUnico As String = IO.Path.Combine(CARTELLA_TRECCANI_FILE_UNICO, "Treccani.txt")
    ''' <summary>
    ''' Passed unchanged to EncryptStringByKey for every line.
    ''' </summary>
    Dim PWD As String = "<ENCRYPTION_KEY>"
    ''' <summary>
    ''' Gets one encrypted line for each line of the joined file, in the same order.
    ''' </summary>
    Dim sNomeFileVocabolarioFinaleCriptato As String = IO.Path.Combine(CARTELLA_TRECCANI, "Treccani.wlc")

    ''' <summary>
    ''' Shows a message box either way, then returns True after all 26 letter folders are processed,
    ''' or False on the first exception. Lines appended before a failure stay in the letter files.
    ''' </summary>
    Public Function ExtractWordsAndMeaningFromXMLFiles2TXTFiles() As Boolean
        Try
            CreateFolder(CARTELLA_TRECCANI)

            ' Each letter subfolder under this fixed root is read at top level only, and GetFiles
            ' raises on a missing letter folder, which ends the whole run through the Catch.
            Dim RootA2Z As String = "C:\Lavoro\Sviluppo-Tiflo\WinLucy\Riferimenti\Treccani\BancaDati\il_treccani\"
            Dim TmpString As String = ""
            Dim IniPos As Integer = 0
            Dim EndPos As Integer = 0
            Dim sTitle As String = ""
            Dim sContent As String = ""

            Dim tmpDirectoryNames = {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M",
                                     "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}

            For Each DirName As String In tmpDirectoryNames
                Dim allFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = Microsoft.VisualBasic.FileIO.FileSystem.GetFiles(
                                                                                                    IO.Path.Combine(RootA2Z, DirName),
                                                                                 FileIO.SearchOption.SearchTopLevelOnly,
                                                                                 "*.*")

                ' Each letter's entries go to their own file; for example, files under the "B"
                ' folder append to B.txt in CARTELLA_TRECCANI.
                Dim NomeFileVocabolario As String = IO.Path.Combine(CARTELLA_TRECCANI, DirName & ".txt")

                For Each myfile As String In allFiles
                    If (IO.Directory.Exists(myfile) = True) Or (System.IO.File.Exists(myfile)) Then
                        ' Files that LoadTmpPlainTextFile2String rejects are skipped silently, as
                        ' are files missing either tag pair, so they add no line.
                        If LoadTmpPlainTextFile2String(myfile, TmpString) Then
                            ' InStr is 1-based and CompareMethod.Text makes the tag search
                            ' case-insensitive; only the first occurrence of each tag is used.
                            IniPos = InStr(TmpString, "<CTIT>", CompareMethod.Text)
                            If (IniPos > 0) Then
                                EndPos = InStr(TmpString, "</CTIT>", CompareMethod.Text)
                                If (EndPos > 0) Then
                                    ' Turns the 1-based InStr positions into a 0-based slice
                                    ' between the tags: start IniPos+5 skips the 6-character
                                    ' "<CTIT>", and length EndPos-IniPos-6 stops before "</CTIT>".
                                    ' For "<CTIT>abc</CTIT>", IniPos=1 and EndPos=10, giving
                                    ' Substring(6, 3) = "abc".
                                    sTitle = TmpString.Substring(IniPos + 5, EndPos - IniPos - 6)
                                    If sTitle.Contains("<![CDATA[") Then
                                        sTitle = sTitle.Replace("<![CDATA[", "")
                                        sTitle = sTitle.Replace("]]>", "")
                                    End If

                                    IniPos = InStr(TmpString, "<content>", CompareMethod.Text)
                                    If (IniPos > 0) Then
                                        EndPos = InStr(TmpString, "</content>", CompareMethod.Text)
                                        If (EndPos > 0) Then
                                            ' Uses the same slicing for the 9-character
                                            ' "<content>": for "<content>xy</content>", IniPos=1
                                            ' and EndPos=12, so Substring(9, 2) = "xy".
                                            sContent = TmpString.Substring(IniPos + 8, EndPos - IniPos - 9)
                                            ' Strips every markup tag except ones opening with
                                            ' "<![CDATA[". The negative lookahead keeps those, so
                                            ' the CDATA markers survive ConvertOldWords and are
                                            ' removed only afterwards.
                                            sContent = System.Text.RegularExpressions.Regex.Replace(sContent, "<(?!!\[CDATA\[)[^>]*>", "")
                                            sContent = ConvertOldWords(sContent)
                                            ' The markers are removed as plain text, so the CDATA
                                            ' text stays in the line and only its wrapper is
                                            ' dropped.
                                            If sContent.Contains("<![CDATA[") Then
                                                sContent = sContent.Replace("<![CDATA[", "")
                                            End If
                                            If sContent.Contains("]]>") Then
                                                sContent = sContent.Replace("]]>", "")
                                            End If

                                            ' A new appending writer opens for each entry, so the
                                            ' letter file grows by one line per source file. Any
                                            ' line break left in the content splits that entry
                                            ' across several lines for the later ReadLine loops.
                                            Using myStreamWriter As New IO.StreamWriter(NomeFileVocabolario, True)
                                                Dim sRiga As String = sTitle & vbTab & sContent
                                                myStreamWriter.WriteLine(sRiga)
                                                myStreamWriter.Close()
                                            End Using
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next

            MsgBox("Estrazione completata con SUCCESSO!", MsgBoxStyle.Information)
            Return True
        Catch ex As Exception
            MsgBox("Errore durante l'estrazione dei dati!", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Letters with no file are skipped, so the joined file keeps the A-to-Z order of the letter
    ''' files that exist, with each line copied unchanged.
    ''' </summary>
    Public Function CreaUnicoFileVocabolario() As Boolean
        Try
            CreateFolder(CARTELLA_TRECCANI_FILE_UNICO)

            Dim tmpLettere = {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M",
                              "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}

            For Each Lettera As String In tmpLettere
                Dim NomeFileVocabolario As String = IO.Path.Combine(CARTELLA_TRECCANI, Lettera & ".txt")
                If System.IO.File.Exists(NomeFileVocabolario) Then
                    Dim myStreamReader As New IO.StreamReader(NomeFileVocabolario)
                    Dim sRiga As String = ""
                    Do
                        sRiga = myStreamReader.ReadLine()
                        If sRiga IsNot Nothing Then
                            ' The target reopens in append mode for each copied line. The final
                            ' ReadLine returns Nothing, which writes nothing and ends the loop.
                            Using myStreamWriter As New IO.StreamWriter(sNomeFileVocabolarioUnico, True)
                                myStreamWriter.WriteLine(sRiga)
                                myStreamWriter.Close()
                            End Using
                        End If
                    Loop While sRiga IsNot Nothing
                    myStreamReader.Close()
                End If
            Next

            MsgBox("Creazione unico file completata con SUCCESSO!", MsgBoxStyle.Information)
            Return True
        Catch ex As Exception
            MsgBox("Errore durante la creazione di un unico file!", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' When the joined file is missing, nothing is written, but the success message still appears
    ''' and True is returned.
    ''' </summary>
    Public Function CriptaFileUnicoVocabolario() As Boolean
        Try
            If System.IO.File.Exists(sNomeFileVocabolarioUnico) Then
                Dim myStreamReader As New IO.StreamReader(sNomeFileVocabolarioUnico)
                Dim sRiga As String = ""
                Do
                    sRiga = myStreamReader.ReadLine()
                    If sRiga IsNot Nothing Then
                        Using myStreamWriter As New IO.StreamWriter(sNomeFileVocabolarioFinaleCriptato, True)
                            Dim sRigaCriptata As String = sRiga
                            ' Each line is encrypted on its own, so the output has exactly one
                            ' encrypted line per input line.
                            sRigaCriptata = EncryptStringByKey(sRigaCriptata, PWD)
                            myStreamWriter.WriteLine(sRigaCriptata)
                            myStreamWriter.Close()
                        End Using
                    End If
                Loop While sRiga IsNot Nothing
                myStreamReader.Close()
            End If

            MsgBox("Criptazione completata con SUCCESSO!", MsgBoxStyle.Information)
            Return True
        Catch ex As Exception
            MsgBox("Errore durante la criptazione dei dati!", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the letter files from the extraction folder, not the joined file, and writes a file
    ''' with the same name for each letter into CARTELLA_TRECCANI_NO_PHONETIC.
    ''' </summary>
    Public Function EliminaFonetica() As Boolean
        Try
            CreateFolder(CARTELLA_TRECCANI_NO_PHONETIC)

            Dim tmpLettere = {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M",
                              "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}

            For Each Lettera As String In tmpLettere
                Dim NomeFileVocabolario As String = IO.Path.Combine(CARTELLA_TRECCANI, Lettera & ".txt")
                Dim NomeFileSenzaFonetica As String = IO.Path.Combine(CARTELLA_TRECCANI_NO_PHONETIC, Lettera & ".txt")
                If System.IO.File.Exists(NomeFileVocabolario) Then
                    Dim myStreamReader As New IO.StreamReader(NomeFileVocabolario)
                    Dim sRiga As String = ""
                    Do
                        sRiga = myStreamReader.ReadLine()
                        If sRiga IsNot Nothing Then
                            Using myStreamWriter As New IO.StreamWriter(NomeFileSenzaFonetica, True)
                                ' RemovePhonetic receives the whole "title<TAB>content" line, and
                                ' its result is written as one line.
                                myStreamWriter.WriteLine(RemovePhonetic(sRiga))
                                myStreamWriter.Close()
                            End Using
                        End If
                    Loop While sRiga IsNot Nothing
                    myStreamReader.Close()
                End If
            Next

            MsgBox("Eliminazione fonetica completata con SUCCESSO!", MsgBoxStyle.Information)
            Return True
        Catch ex As Exception
            MsgBox("Errore durante l'eliminazione della fonetica!", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function
End Module
