' Drives the FineReader Engine for scanning and OCR through state shared across the program.
' LoadFREngine obtains the engine object from the native library into Common.Engine and builds the
' module's image-preparation and page-processing settings; ScanImage, ProcessImage and
' GetScannersList all assume that engine is present. ScanImage writes a scanned image into the
' temp folder and returns its path by reference, ProcessImage turns such an image into a text file
' beside it and also returns that path by reference, and UnloadFREngine releases the engine. The
' two license checks only test that folders and files exist.
Imports FREngine
Imports System.Runtime.InteropServices
Module FineReaderOcr

    'FINEREADER
    Private Declare Auto Function GetEngineObject Lib "FREngine.dll" ( _
    ByVal devSN As String, ByVal opLicPathName As String, _
    ByVal opLicPassword As String, ByRef engineObj As FREngine.Engine _
    ) As Integer
    Private Declare Function DeinitializeEngine Lib "FREngine.dll" ( _
          ) As Int32

    ''' <summary>
    ''' Recreated on every ProcessImage call and closed in its Finally block.
    ''' </summary>
    Dim FRDocument As FREngine.FRDocument = Nothing
    ''' <summary>
    ''' Shared page-processing and image-preparation settings, built by PrepareProcessImage and
    ''' reused by every ProcessImage call.
    ''' </summary>
    Dim ppp As PageProcessingParams = Nothing
    Dim pim As PrepareImageMode = Nothing
    ''' <summary>
    ''' Per-page clean-up switches applied in ProcessImage; each step also runs whenever the caller
    ''' marks the image as a photo.
    ''' </summary>
    Dim bdetectOrientation As Boolean = True
    Dim bCorrectGeometricalDistortions As Boolean = False
    Dim bCorrectSkew As Boolean = False
    Dim bCorrectNoise As Boolean = False
    Dim bCorrectBlur As Boolean = False
    Dim bRemoveGarbage As Boolean = True
    ''' <summary>
    ''' Default scan resolution and picture mode; ScanImage can override only the picture mode.
    ''' </summary>
    Dim iResolution As Integer = 300
    Dim iPictureMode As Integer = 1

    Private Function GetFreDllFolder() As String

        Dim result As String = CStr(Common.FRE_DLL_FOLDER)
        Return result

    End Function
    Private Function GetFreDeveloperSN() As String
        Dim result As String = CStr(Common.FRE_DEVELOP_LICENSE_NUMBER)    ' licenza SDK
        Return result

    End Function
    Private Function GetFreRuntimeOpenSN() As String
        Dim result As String = CStr(Common.FRE_RUNTIME_LICENSE_NUMBER)
        Return result

    End Function

    ''' <summary>
    ''' Returns 0 when the engine is already loaded or was created now, 1 for license type 0 or any
    ''' exception, and otherwise the nonzero result of GetEngineObject.
    ''' </summary>
    Public Function LoadFREngine() As Integer

        LoadFREngine = 0

        Dim msg As New Messaggio

        Try
            If Common.Engine IsNot Nothing Then Return LoadFREngine
            'PERCORSO DI LAVORO
            ChDir(GetFreDllFolder)

            'licenza open
            If Common.giFRE_License_Type = 0 Then Return 1


            Dim sn As String = GetFreDeveloperSN()
            Dim sn1 As String = GetFreRuntimeOpenSN()
            Dim lic As String = ""
            Dim pwd As String = "<FRE_LICENSE_PASSWORD>"


            LoadFREngine = GetEngineObject(sn, lic, pwd, Common.Engine)
            If LoadFREngine <> 0 Then Return LoadFREngine

            ' The result is ignored here; ProcessImage rebuilds the settings if they are still
            ' missing.
            PrepareProcessImage()

            Return 0
        Catch ex As Exception
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 when no engine is loaded, otherwise the result of DeinitializeEngine.
    ''' </summary>
    Public Function UnloadFREngine() As Integer
        UnloadFREngine = 0

        Try
            If Common.Engine Is Nothing Then Return UnloadFREngine
            Common.Engine = Nothing
            ' Dropping the reference and forcing collection plus finalizers releases the COM
            ' wrappers before the native deinitialisation runs.
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

            UnloadFREngine = DeinitializeEngine()
            Return UnloadFREngine
        Catch ex As Exception
            Return UnloadFREngine
        End Try

    End Function

    ''' <summary>
    ''' Return codes: -1 success, 1 no scanner whose name contains Common.gsNomeScanner, 2 its
    ''' settings could not be read, 3 any other exception. The output path is cleared first, so on
    ''' failure the caller gets an empty string.
    ''' </summary>
    Public Function ScanImage(ByRef sNomeFileTmpImmagine As String, Optional ByVal pictureMode As Integer = -1) As Integer

        Dim msg As New Messaggio

        sNomeFileTmpImmagine = ""

        Try
            Dim scanManager As FREngine.ScanManager = Nothing
            scanManager = Common.Engine.CreateScanManager()
            Dim scanSources As FREngine.StringsCollection = Nothing

            scanSources = scanManager.ScanSources

            Dim bScannerTrovato = False
            Dim i As Integer = 0
            Dim scannerName As String = ""
            ' i is advanced after the match too, so scannerName still holds the first matching
            ' source when the loop stops.
            Do While bScannerTrovato = False And i < scanSources.Count
                scannerName = scanSources.Item(i)
                If scannerName.Contains(Common.gsNomeScanner) Then bScannerTrovato = True
                i += 1
            Loop
            If bScannerTrovato = False Then
                Return 1
            End If

            Dim scanSourceSettings As FREngine.ScanSourceSettings
            Try
                scanSourceSettings = scanManager.ScanSource(scannerName)
            Catch ex As Exception
                Return 2

            End Try

            ' The engine enum value selects no scan-options interface for this scan.
            scanManager.ScanOptionsInterfaceType = FREngine.ScanOptionsInterfaceTypeEnum.SOIT_None

        

            scanSourceSettings.Resolution = iResolution

            scanSourceSettings.PictureMode = iPictureMode

            If pictureMode <> -1 Then
                ' Only 0, 1 and 2 are accepted; any other value keeps the module default set just
                ' above.
                If pictureMode >= 0 And pictureMode <= 2 Then
                    scanSourceSettings.PictureMode = pictureMode
                End If
            End If

            ' The changed settings take effect only once they are written back to the manager.
            scanManager.ScanSource(scannerName) = scanSourceSettings
            Dim imageFiles As FREngine.StringsCollection = Nothing
            imageFiles = scanManager.Scan(scannerName, Common.tempFolder, False)

            ' When the scan returns several files, only the last one is handed back.
            sNomeFileTmpImmagine = imageFiles.Item(imageFiles.Count - 1)
            Return -1

        Catch ex As Exception
            Return 3
        End Try


    End Function
    Public Function PrepareProcessImage() As Integer

        Try
            ' PREPARO ACQUISIZIONE
            pim = Common.Engine.CreatePrepareImageMode()
            ' Skew is left to ProcessImage, which corrects it per page only when asked.
            pim.CorrectSkewMode = 0
            pim.AutoOverwriteResolution = True
            pim.UseFastBinarization = True


            ' PREPARO RICONOSCIMENTO
            ppp = Common.Engine.CreatePageProcessingParams()
            ppp.RemoveGeometricalDistortions = bCorrectGeometricalDistortions
            ppp.DetectOrientation = bdetectOrientation   'necessita lingua


            ' PREPARO LINGUA + NATIONAL
            If Common.gsLanguageName = "IT" Then
                ppp.RecognizerParams.SetPredefinedTextLanguage("Italian")
            ElseIf Common.gsLanguageName = "EN" Then
                ppp.RecognizerParams.SetPredefinedTextLanguage("English")
            ElseIf Common.gsLanguageName = "HR" Then
                ppp.RecognizerParams.SetPredefinedTextLanguage("Croatian")
            ElseIf Common.gsLanguageName = "ES" Then
                ppp.RecognizerParams.SetPredefinedTextLanguage("Spanish")
            ElseIf Common.gsLanguageName = "FR" Then
                ppp.RecognizerParams.SetPredefinedTextLanguage("French")
            ElseIf Common.gsLanguageName = "AL" Then
                ppp.RecognizerParams.SetPredefinedTextLanguage("Albanian")
            End If


            Return 0
        Catch ex As Exception
            Return 1

        End Try
    End Function


    ''' <summary>
    ''' Returns 0 on success or when the image yields no pages (the path is then left unchanged),
    ''' and 1 on any failure.
    ''' </summary>
    Public Function ProcessImage(ByRef sNomeFileTmpImmagine As String, Optional ByVal isPhoto As Boolean = False) As Integer

        Try

            FRDocument = Nothing
            FRDocument = Common.Engine.CreateFRDocument()

            ' Settings are rebuilt only when missing; table-mode options below are then set on the
            ' same shared object on every call.
            If ppp Is Nothing Or pim Is Nothing Then
                If PrepareProcessImage() = 1 Then
                    Return 1
                End If
            End If


            ' Table mode switches off table detection and forces single-column reading; normal
            ' mode turns both back on.
            If Common.bTableMode Then
                ppp.PageAnalysisParams.DetectTables = False
                ppp.PageAnalysisParams.ProhibitModelAnalysis = True
                ppp.PageAnalysisParams.SingleColumnMode = True
            Else
                ppp.PageAnalysisParams.DetectTables = True
                ppp.PageAnalysisParams.ProhibitModelAnalysis = False
                ppp.PageAnalysisParams.SingleColumnMode = False
            End If



            FRDocument.AddImageFile(sNomeFileTmpImmagine, pim)
            If FRDocument.Pages.Count = 0 Then Return 0

            For pageNum As Integer = 0 To FRDocument.Pages.Count - 1
                Dim page As IFRPage = Nothing
                page = FRDocument.Pages(pageNum)


                If bCorrectGeometricalDistortions Or isPhoto Then
                    page.RemoveGeometricalDistortions(ppp.ObjectsExtractionParams)
                End If

                If bCorrectSkew Or isPhoto Then
                    page.ImageDocument.CorrectSkew(48)
                End If

                If bCorrectNoise Or isPhoto Then
                    page.ImageDocument.RemoveCameraNoise()
                End If

                If bCorrectBlur Or isPhoto Then
                    page.ImageDocument.RemoveCameraBlur()
                End If

                If bRemoveGarbage Or isPhoto Then
                    page.ImageDocument.RemoveGarbage()
                End If

            Next


            FRDocument.Process(ppp)

            ' The text goes beside the image with a .txt extension, e.g. C:\tmp\scan.tif becomes
            ' C:\tmp\scan.txt, and that path replaces the caller's variable.
            Dim OutputFile1 As String = System.IO.Path.ChangeExtension(sNomeFileTmpImmagine, ".txt")
            FRDocument.Export(OutputFile1, FREngine.FileExportFormatEnum.FEF_Text)

            sNomeFileTmpImmagine = OutputFile1


            Return 0
        Catch ex As Exception

            Return 1

        Finally

            If FRDocument IsNot Nothing Then FRDocument.Close()

        End Try

    End Function


    ''' <summary>
    ''' Checks only that the engine folder, the runtime license folder and the open license file
    ''' exist; it does not load or validate anything.
    ''' </summary>
    Public Function FineReaderAndOpenLicenseInstalled() As Boolean

        If IO.Directory.Exists(Common.FRE_DLL_FOLDER) = False Then Return False
        If IO.Directory.Exists(Common.FRE_RUNTIME_LICENSE_FOLDER) = False Then Return False
        If IO.File.Exists(IO.Path.Combine(Common.FRE_RUNTIME_LICENSE_FOLDER, Common.OPEN_LICENSE_FILE_NAME)) = False Then Return False
        Return True
    End Function


    ''' <summary>
    ''' checks the fine reader DLL are in the directory 
    ''' </summary>
    Public Function FineReaderAndSDKLicenseInstalled() As Boolean

        ' Differs from the open-license check only in the license file it looks for.
        If IO.Directory.Exists(Common.FRE_DLL_FOLDER) = False Then Return False
        If IO.Directory.Exists(Common.FRE_RUNTIME_LICENSE_FOLDER) = False Then Return False
        If IO.File.Exists(IO.Path.Combine(Common.FRE_RUNTIME_LICENSE_FOLDER, Common.SDK_LICENSE_FILE_NAME)) = False Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing when the engine is not loaded, when no scan source exists (the array is
    ''' never allocated) or after an error, which is also shown in a message box.
    ''' </summary>
    Function GetScannersList() As String()

        Try
            If Common.Engine Is Nothing Then Return Nothing
            Dim stringarray() As String = Nothing
            Dim scanManager As FREngine.ScanManager = Nothing
            scanManager = Common.Engine.CreateScanManager()
            Dim scanSources As FREngine.StringsCollection = Nothing

            scanSources = scanManager.ScanSources
            For i As Integer = 0 To scanSources.Count - 1
                ' The array grows by one element per source, keeping the earlier names.
                ReDim Preserve stringarray(i)
                stringarray(i) = scanSources.Item(i).ToString
            Next
            Return stringarray
        Catch ex As Exception
            MsgBox("Error " & ex.Message & " " & ex.StackTrace.ToString)
            Return Nothing
        End Try


    End Function


End Module
