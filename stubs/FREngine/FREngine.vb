' Stand-in for the ABBYY FineReader Engine COM interop (namespace FREngine): OCR engine and scanner.
' Only the types and members that FineReaderOcr.vb, Editor.Scansione.vb and Common.vb use.
' Recognition is handed to Debian's tesseract (tesseract-ocr, tesseract-ocr-ita), PDF pages are
' turned into images by poppler's pdftoppm, and image PDFs are written by tesseract's "pdf" config.
' The scanner is a device: one "stand-in scanner" is listed; the sheets on its glass are the image
' files of the folder named by WINLUCY_SCANNER_IN (without it no device is connected).
' The engine itself is obtained through FREngine.dll's GetEngineObject, behind the licence check of
' Form1.InitFineReader; nothing here touches that check.
Imports System.Diagnostics
Imports System.IO

Namespace FREngine

    Public Enum ScanOptionsInterfaceTypeEnum
        SOIT_None = 0
    End Enum

    Public Enum FileExportFormatEnum
        FEF_Text = 0
    End Enum

    Public Enum ImageFileFormatEnum
        IFF_JpegColorJfif = 0
        IFF_PDF = 1
    End Enum

    Public Class Engine

        ' Profiles tune the engine between speed and accuracy; tesseract has a single mode.
        Public Sub LoadPredefinedProfile(ByVal profileName As String)
        End Sub

        Public Function CreateScanManager() As ScanManager
            Return New ScanManager
        End Function

        Public Function CreatePrepareImageMode() As PrepareImageMode
            Return New PrepareImageMode
        End Function

        Public Function CreatePageProcessingParams() As PageProcessingParams
            Return New PageProcessingParams
        End Function

        Public Function CreateFRDocument() As FRDocument
            Return New FRDocument
        End Function

        Public Function PrepareAndOpenImage(ByVal imageFile As String, ByVal prepareMode As Object, ByVal callback As Object, ByVal pageIndices As Object) As ImageDocument
            If Not IO.File.Exists(imageFile) Then Throw New FileNotFoundException("Image file not found", imageFile)
            Return New ImageDocument(imageFile)
        End Function

    End Class

    Public Class StringsCollection
        Private ReadOnly elementi As List(Of String)

        Friend Sub New(ByVal items As IEnumerable(Of String))
            elementi = New List(Of String)(items)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return elementi.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As String
            Get
                Return elementi(index)
            End Get
        End Property
    End Class

    Public Class ScanSourceSettings
        Public Property Resolution As Integer = 300
        Public Property PictureMode As Integer = 1
    End Class

    Public Class ScanManager
        Public Const NOME_SCANNER As String = "stand-in scanner"

        Private ReadOnly impostazioni As New Dictionary(Of String, ScanSourceSettings)

        Public Property ScanOptionsInterfaceType As ScanOptionsInterfaceTypeEnum

        Public ReadOnly Property ScanSources As StringsCollection
            Get
                Return New StringsCollection({NOME_SCANNER})
            End Get
        End Property

        Public Property ScanSource(ByVal sourceName As String) As ScanSourceSettings
            Get
                If sourceName <> NOME_SCANNER Then Throw New ArgumentException("Unknown scan source: " & sourceName)
                If Not impostazioni.ContainsKey(sourceName) Then impostazioni(sourceName) = New ScanSourceSettings
                Return impostazioni(sourceName)
            End Get
            Set(ByVal value As ScanSourceSettings)
                If sourceName <> NOME_SCANNER Then Throw New ArgumentException("Unknown scan source: " & sourceName)
                impostazioni(sourceName) = value
            End Set
        End Property

        ' Each scan takes the first sheet (by name) of the folder WINLUCY_SCANNER_IN off the glass and
        ' writes its image into folder. Without that folder no device is connected; an empty folder
        ' has no sheet to scan.
        Public Function Scan(ByVal sourceName As String, ByVal folder As String, ByVal showUI As Boolean) As StringsCollection
            Dim sVetro As String = Environment.GetEnvironmentVariable("WINLUCY_SCANNER_IN")
            If sourceName <> NOME_SCANNER OrElse String.IsNullOrEmpty(sVetro) OrElse Not Directory.Exists(sVetro) Then
                Throw New IOException("Scanner """ & sourceName & """: no device connected")
            End If
            Dim fogli As String() = Directory.GetFiles(sVetro)
            If fogli.Length = 0 Then Throw New IOException("Scanner """ & sourceName & """: no sheet to scan")
            Array.Sort(fogli, StringComparer.Ordinal)
            Dim sImmagine As String = Path.Combine(folder, "scan_" & Guid.NewGuid().ToString("N") & Path.GetExtension(fogli(0)))
            IO.File.Move(fogli(0), sImmagine)
            Return New StringsCollection({sImmagine})
        End Function
    End Class

    Public Class PrepareImageMode
        Public Property CorrectSkewMode As Integer
        Public Property AutoOverwriteResolution As Boolean
        Public Property UseFastBinarization As Boolean
    End Class

    Public Class RecognizerParams
        ' tesseract language codes (tesseract -l); Italian text may quote English.
        Friend Lingua As String = "ita+eng"

        Public Sub SetPredefinedTextLanguage(ByVal languageName As String)
            Select Case languageName
                Case "Italian" : Lingua = "ita+eng"
                Case "English" : Lingua = "eng"
                Case "Croatian" : Lingua = "hrv"
                Case "Spanish" : Lingua = "spa"
                Case "French" : Lingua = "fra"
                Case "Albanian" : Lingua = "sqi"
                Case Else : Throw New ArgumentException("Unknown language: " & languageName)
            End Select
        End Sub
    End Class

    Public Class PageAnalysisParams
        Public Property DetectTables As Boolean = True
        Public Property ProhibitModelAnalysis As Boolean
        Public Property SingleColumnMode As Boolean
    End Class

    Public Class ObjectsExtractionParams
    End Class

    Public Class PageProcessingParams
        Public Property RemoveGeometricalDistortions As Boolean
        Public Property DetectOrientation As Boolean
        Public ReadOnly Property RecognizerParams As New RecognizerParams
        Public ReadOnly Property PageAnalysisParams As New PageAnalysisParams
        Public ReadOnly Property ObjectsExtractionParams As New ObjectsExtractionParams
    End Class

    Public Class Image
        Private ReadOnly sFile As String

        Friend Sub New(ByVal imageFile As String)
            sFile = imageFile
        End Sub

        Public Sub WriteToFile(ByVal fileName As String, ByVal format As ImageFileFormatEnum, ByVal compression As Object, ByVal params As Object)
            Select Case format
                Case ImageFileFormatEnum.IFF_JpegColorJfif
                    ' libgdiplus opens and writes the files itself: no MONO_IOMAP for the "\" paths.
                    Using bmp As New System.Drawing.Bitmap(Tesseract.Locale(sFile))
                        bmp.Save(Tesseract.Locale(fileName), System.Drawing.Imaging.ImageFormat.Jpeg)
                    End Using
                Case ImageFileFormatEnum.IFF_PDF
                    ' tesseract writes <base>.pdf: the image with its recognised text beneath.
                    Dim sBase As String = Path.Combine(Path.GetTempPath(), "frengine_" & Guid.NewGuid().ToString("N"))
                    Tesseract.Esegui(sFile, sBase, "ita+eng", 3, "pdf")
                    If IO.File.Exists(fileName) Then IO.File.Delete(fileName)
                    IO.File.Move(sBase & ".pdf", fileName)
                Case Else
                    Throw New ArgumentException("Unsupported image format")
            End Select
        End Sub
    End Class

    Public Class ImageDocument
        Private ReadOnly sFile As String

        Friend Sub New(ByVal imageFile As String)
            sFile = imageFile
        End Sub

        Public ReadOnly Property ColorImage As Image
            Get
                Return New Image(sFile)
            End Get
        End Property

        ' tesseract binarises, deskews and cleans the page itself while recognising it.
        Public Sub CorrectSkew(ByVal flags As Integer)
        End Sub

        Public Sub RemoveCameraNoise()
        End Sub

        Public Sub RemoveCameraBlur()
        End Sub

        Public Sub RemoveGarbage()
        End Sub
    End Class

    Public Class IFRPage
        Friend ReadOnly FileImmagine As String
        Friend Testo As String = Nothing

        Friend Sub New(ByVal imageFile As String)
            FileImmagine = imageFile
        End Sub

        Public ReadOnly Property ImageDocument As ImageDocument
            Get
                Return New ImageDocument(FileImmagine)
            End Get
        End Property

        Public Sub RemoveGeometricalDistortions(ByVal params As ObjectsExtractionParams)
        End Sub
    End Class

    Public Class FRPages
        Friend ReadOnly Elenco As New List(Of IFRPage)

        Public ReadOnly Property Count As Integer
            Get
                Return Elenco.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As IFRPage
            Get
                Return Elenco(index)
            End Get
        End Property
    End Class

    Public Class FRDocument
        Public ReadOnly Property Pages As New FRPages
        Private ReadOnly cartelleTemporanee As New List(Of String)

        ' An image file gives one page; a PDF gives one page per PDF page (rendered by pdftoppm).
        Public Sub AddImageFile(ByVal imageFile As String, ByVal prepareMode As PrepareImageMode)
            If Not IO.File.Exists(imageFile) Then Throw New FileNotFoundException("Image file not found", imageFile)
            If Path.GetExtension(imageFile).ToLowerInvariant() <> ".pdf" Then
                Pages.Elenco.Add(New IFRPage(imageFile))
                Return
            End If
            Dim sCartella As String = Path.Combine(Path.GetTempPath(), "frengine_" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(sCartella)
            cartelleTemporanee.Add(sCartella)
            Tesseract.Avvia("pdftoppm", "-r 300 -png " & Tesseract.Quota(imageFile) & " " & Tesseract.Quota(Path.Combine(sCartella, "p")))
            Dim immagini As String() = Directory.GetFiles(sCartella, "p-*.png")
            ' pdftoppm pads page numbers to equal width, so name order is page order.
            Array.Sort(immagini, StringComparer.Ordinal)
            For Each s As String In immagini
                Pages.Elenco.Add(New IFRPage(s))
            Next
        End Sub

        Public Sub Process(ByVal params As PageProcessingParams)
            Dim sLingua As String = "ita+eng"
            Dim psm As Integer = 3
            If params IsNot Nothing Then
                sLingua = params.RecognizerParams.Lingua
                ' tesseract page segmentation: 4 = a single column, 3 = automatic layout.
                If params.PageAnalysisParams.SingleColumnMode Then psm = 4
            End If
            For Each p As IFRPage In Pages.Elenco
                Dim sBase As String = Path.Combine(Path.GetTempPath(), "frengine_" & Guid.NewGuid().ToString("N"))
                Tesseract.Esegui(p.FileImmagine, sBase, sLingua, psm, "")
                p.Testo = IO.File.ReadAllText(sBase & ".txt", Text.Encoding.UTF8)
                IO.File.Delete(sBase & ".txt")
            Next
        End Sub

        Public Sub Export(ByVal fileName As String, ByVal format As FileExportFormatEnum)
            If format <> FileExportFormatEnum.FEF_Text Then Throw New ArgumentException("Unsupported export format")
            If Pages.Elenco.Exists(Function(p) p.Testo Is Nothing) Then Process(Nothing)
            Dim testi As New List(Of String)
            For Each p As IFRPage In Pages.Elenco
                ' tesseract ends each page with a form feed.
                testi.Add(p.Testo.TrimEnd(ChrW(12), ChrW(10), ChrW(13)).Replace(vbLf, vbCrLf))
            Next
            IO.File.WriteAllText(fileName, String.Join(vbCrLf & vbCrLf, testi) & vbCrLf, New Text.UTF8Encoding(True))
        End Sub

        Public Sub Close()
            Pages.Elenco.Clear()
            For Each s As String In cartelleTemporanee
                Try
                    Directory.Delete(s, True)
                Catch ex As Exception
                End Try
            Next
            cartelleTemporanee.Clear()
        End Sub
    End Class

    ' Runs the Debian command-line tools.
    Friend Module Tesseract

        ' One argument for Mono's shell-style command line. The program joins paths with "\"
        ' (which MONO_IOMAP maps for its own file calls, not for other programs): they become "/".
        Friend Function Quota(ByVal s As String) As String
            s = Locale(s)
            Return """" & s.Replace("\", "\\").Replace("""", "\""") & """"
        End Function

        Friend Function Locale(ByVal s As String) As String
            If Path.DirectorySeparatorChar = "/"c Then Return s.Replace("\"c, "/"c)
            Return s
        End Function

        ' tesseract <image> <base> -l <languages> --psm <n> [config]: writes <base>.txt or <base>.pdf.
        ' If a language's data is not installed, Italian and English are used.
        Friend Sub Esegui(ByVal imageFile As String, ByVal outBase As String, ByVal lingua As String, ByVal psm As Integer, ByVal config As String)
            Dim sArgs As String = Quota(imageFile) & " " & Quota(outBase) & " --psm " & psm & " -l "
            Dim sCfg As String = If(config = "", "", " " & config)
            If Avvia("tesseract", sArgs & lingua & sCfg, False) = 0 Then Return
            If lingua = "ita+eng" Then Throw New IOException("tesseract failed on " & imageFile)
            Avvia("tesseract", sArgs & "ita+eng" & sCfg)
        End Sub

        Friend Function Avvia(ByVal programma As String, ByVal argomenti As String, Optional ByVal bErrore As Boolean = True) As Integer
            Dim psi As New ProcessStartInfo(programma, argomenti)
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            Using pr As Process = Process.Start(psi)
                Dim errore = pr.StandardError.ReadToEndAsync()
                pr.StandardOutput.ReadToEnd()
                pr.WaitForExit()
                If pr.ExitCode <> 0 And bErrore Then Throw New IOException(programma & " failed: " & errore.Result)
                Return pr.ExitCode
            End Using
        End Function

    End Module

End Namespace
