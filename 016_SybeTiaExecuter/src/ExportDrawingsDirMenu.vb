Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports SybeTia.CLib.Helpers
Imports SybeTia.CLib.Model
Imports SybeTia.CCLib.Helpers
Imports SybeTia.Decoder
Imports SybeTia.Decoder.Helper
Imports SybeTia.Decoder.Interfaces
Imports SybeTia.Decoder.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Public Class ExportDrawingsDirMenu
    Private swApp As SldWorks
    Dim Part As Object
    Dim SelMgr As Object
    Dim boolstatus As Boolean
    Dim longstatus As Long
    Dim longwarnings As Long
    Dim sldView As Object
    Dim NomFichier As String
    Dim NomFichierSansExtension As String
    Dim PathDepart As String
    Dim PathArrivee As String
    Dim swCustPrpMgr As SolidWorks.Interop.sldworks.CustomPropertyManager
    Dim ValeurRev As String
    Dim NombreFichierSource As Integer
    Dim NombreFichierDestination As Integer
    Dim OkSource As Boolean
    Dim OkDestination As Boolean
    Dim fs As Object
    Dim f As Object
    Dim TimeDebut As Single
    Dim TimeFin As Single
    Dim Errors As Collection
    Dim currentTime As Date
    Dim ConsoleView As MCEProgressConsole
    ''' <summary>
    ''' True writes all sheets of a drawing into one file. False writes one file per sheet.
    ''' </summary>
    Public ALLSHEETS_ONEDOCUMENT As Boolean = True
    Dim OUTPUT_FOLDER As String
    Dim SELECTED_DRWFOLDER As String
    Dim OUTPUT_FILENAME_CODE As String
    Dim EXPORT_EXTENSION As String


    ''' <summary>
    ''' Constructor for ExportDrawingsDirMenu, getting the consoleView for progress
    ''' </summary>
    ''' <param name="_progressConsole">The object displaying console information and progress</param>
    Public Sub New(_progressConsole As MCEProgressConsole)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ConsoleView = _progressConsole
    End Sub

    ''' <summary>
    ''' Main function of the menu, running the export for each selected file inside the DataGridView
    ''' </summary>
    ''' <param name="SwApp">The SolidWorks instance</param>
    Public Sub Export(ByVal SwApp As SldWorks)
        Me.swApp = SwApp
        ' The total counts every row, ticked or not. AddStep runs for every row, so progress ends
        ' at the total.
        ConsoleView.Reset(dgvFiles.Rows.Count)
        'Selected model's DECODER to be used in output filename
        Dim SEL_DOC As ModelDoc2 = CType(SwApp.ActiveDoc, ModelDoc2)
        ' Taken once, before any drawing is opened, so every output name decodes against the model
        ' that was active when Export started. With no active document, the master decoder is
        ' built over Nothing.
        Dim MASTER_DOC As MCD_MC = CType(IIf(SEL_DOC Is Nothing, New MCD_MC(Nothing), New MCD_MC(MCD_ObjectHelper.GenerateDoc(SEL_DOC, Nothing, 1))), MCD_MC)
        Dim MASTER_SYS As New MCD_SYS
        'Adds the trailing separator to the OUTPUT_FOLDER
        OUTPUT_FOLDER = CStr(IIf(String.IsNullOrWhiteSpace(OUTPUT_FOLDER) OrElse String.IsNullOrEmpty(OUTPUT_FOLDER), "", $"{OUTPUT_FOLDER}\"))
        Dim row As DataGridViewRow
        Dim checkBoxCell As DataGridViewCheckBoxCell
        For Each row In dgvFiles.Rows
            'If column doesnt exist, its not exportable
            checkBoxCell = TryCast(row.Cells(0), DataGridViewCheckBoxCell)
            ' An unset value converts to False, so such rows are skipped.
            If checkBoxCell IsNot Nothing AndAlso CBool(checkBoxCell.Value) Then
                ' Cells are read by column index, not display order, so user-reordered columns
                ' still give path and name here.
                Dim FILE_PATH As String = row.Cells(1).Value.ToString
                Dim FILE_NAME As String = row.Cells(2).Value.ToString
                ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.START_EXPORTING_FILE_CONSOLE_MESSAGE}: {FILE_NAME}")
                ExportSheetsFromDrawing(FILE_PATH, OUTPUT_FOLDER, MASTER_SYS, MASTER_DOC)
                ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.DONE_EXPORTING_FILE_CONSOLE_MESSAGE}: {FILE_NAME}")
            End If
            ConsoleView.AddStep()
        Next
    End Sub

    ''' <summary>
    ''' Exports all the sheets of a drawing document (or only one) to their output path.
    ''' </summary>
    ''' <param name="drawingPath">The path of the file to export</param>
    ''' <param name="pdfFolderPath">the path where the new file must be saved</param>
    ''' <param name="MCD_SYS_Inst">The SYS decoder instance</param>
    ''' <param name="MCD_MC_Inst">The Master Doc decoder instance</param>
    Private Sub ExportSheetsFromDrawing(drawingPath As String, pdfFolderPath As String, ByRef MCD_SYS_Inst As MCD_SYS, ByRef MCD_MC_Inst As MCD_MC)
        'Opens the drawing document
        Dim errors As Integer
        Dim warnings As Integer

        Dim wasOpen As Boolean = swApp.GetOpenDocumentByName(drawingPath) IsNot Nothing
        ' Opened silently. The error and warning codes aren't reported, only the Nothing result.
        Dim swModel As ModelDoc2 = swApp.OpenDoc6(drawingPath, CType(swDocumentTypes_e.swDocDRAWING, Integer), CType(swOpenDocOptions_e.swOpenDocOptions_Silent, Integer), "", errors, warnings)
        If swModel Is Nothing Then
            ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.FAILED_TO_OPEN_DRAWING_FILE_CONSOLE_MESSAGE}: {drawingPath}", Color.Red)
            Exit Sub
        End If
        Dim swDoc As DrawingDoc = CType(swModel, DrawingDoc)
        Dim swVer As New CCLib.Models.solidworksapi.SWVersion(swApp)
        ' Built once per drawing and shared by every sheet decoder below.
        Dim DrawingDECODE_SUBOBJ As IMCD_SW_Drawing = MCD_ObjectHelper.GenerateDoc(swModel, Nothing, 1)
        Dim MCD_SW_Inst As MCD_SW = New MCD_SW(swVer, DrawingDECODE_SUBOBJ, Nothing, Nothing)
        Dim DecoderInstance As MCDInstance_Model = New MCDInstance_Model(MCD_SW_Inst, MCD_MC_Inst, MCD_SYS_Inst)
        If swModel Is Nothing Then
            ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.FAILED_TO_OPEN_DRAWING_FILE_CONSOLE_MESSAGE}: {drawingPath}")
            Exit Sub
        End If
        Dim ThisModelvMgr As SelectionMgr = CType(swModel.SelectionManager, SelectionMgr)
        Dim allSheets As Object = swDoc.GetSheetNames()
        Dim iMultiSheets As Integer
        If ALLSHEETS_ONEDOCUMENT Then
            'ONE DOCUMENT, MULTISHEET
            Dim sheetNames() As String = CType(allSheets, String())
            ' In one-document mode the name is decoded against the current sheet, while all sheet
            ' names are still passed to the export.
            Dim swSheet As Sheet = swDoc.IGetCurrentSheet()
            MCD_SW_Inst = New MCD_SW(swVer, DrawingDECODE_SUBOBJ, MCD_ObjectHelper.GenerateSheet(DrawingDECODE_SUBOBJ, swSheet), Nothing)
            DecoderInstance = New MCDInstance_Model(MCD_SW_Inst, MCD_MC_Inst, MCD_SYS_Inst)
            ExportDrawing(swModel, DecoderInstance, pdfFolderPath, sheetNames)
        Else
            'MULTIDOCUMENT, MULTISHEET
            For iMultiSheets = 0 To UBound(allSheets)
                'Deselects any selection by clearing the selection of the document aswell as the active sheet
                swModel.ClearSelection2(True)
                ' A one-element array makes the export below cover this sheet only and adds the
                ' sheet suffix to the file name.
                Dim expSheet(0) As String
                expSheet(0) = CStr(allSheets(iMultiSheets))
                swModel.Extension.SelectByID2(CStr(allSheets(iMultiSheets)), "SHEET", 0, 0, 0, False, 0, Nothing, 0)
                ' The sheet comes from the selection rather than the active sheet, so the decoder
                ' names the file after the sheet being exported.
                Dim swSheet As Sheet = ThisModelvMgr.GetSelectedObject6(1, -1)
                MCD_SW_Inst = New MCD_SW(swVer, DrawingDECODE_SUBOBJ, MCD_ObjectHelper.GenerateSheet(DrawingDECODE_SUBOBJ, swSheet), Nothing)
                DecoderInstance = New MCDInstance_Model(MCD_SW_Inst, MCD_MC_Inst, MCD_SYS_Inst)
                ExportDrawing(swModel, DecoderInstance, pdfFolderPath, expSheet)
            Next iMultiSheets
        End If
        ' Runs once, after every sheet is exported. All decoders built above share
        ' DrawingDECODE_SUBOBJ, so whichever DecoderInstance is left still points at this
        ' drawing's path. It is skipped when the open fails, because nothing was opened then,
        ' and when the drawing was already open before the export.
        If Not wasOpen Then swApp.QuitDoc(DecoderInstance.SW.DOC.Path)
    End Sub

    ''' <summary>
    ''' Exports the drawing to the format selected by the export extension
    ''' </summary>
    ''' <param name="swModel">The drawing model (active sheet)</param>
    ''' <param name="decoderInstance">The decoder instance used for the output filename</param>
    ''' <param name="outputFolder">The selected folder to save the new file</param>
    ''' <param name="expSheets">The array of Sheet Names that should be exported</param>
    Private Sub ExportDrawing(ByRef swModel As ModelDoc2, ByRef decoderInstance As MCDInstance_Model, ByRef outputFolder As String, ByRef expSheets() As String)
        ' EXPORT_EXTENSION must be set through CFG_EXPORTExtensionChanges before Export, since
        ' ToUpper is called on it. Any value other than the three listed exports nothing and logs
        ' nothing.
        Select Case EXPORT_EXTENSION.ToUpper()
            Case ".PDF"
                ExportPdf(swModel, decoderInstance, outputFolder, expSheets)
            Case ".DWG"
                ExportDwg(swModel, decoderInstance, outputFolder, expSheets)
            Case ".DXF"
                ExportDxf(swModel, decoderInstance, outputFolder, expSheets)
            Case Else
                ' Do nothing
        End Select
    End Sub

    ''' <summary>
    ''' Export the model (Drawing or Part) document, containing only the specified sheets, to a .pdf file at the specified path
    ''' </summary>
    ''' <param name="swModel">The drawing model (active sheet)</param>
    ''' <param name="decoderInstance">The decoder instance used for the output filename</param>
    ''' <param name="outputFolder">The selected folder to save the new .pdf</param>
    ''' <param name="expSheets">The array of Sheet Names that should be exported</param>
    ''' <remarks>The output filename will have the following format"${outputFolder}{The decoded filename or document name}.pdf"</remarks>
    Public Sub ExportPdf(ByRef swModel As ModelDoc2, ByRef decoderInstance As MCDInstance_Model, ByRef outputFolder As String, ByRef expSheets() As String)
        Dim pdfExportData As ExportPdfData = CType(swApp.GetExportFileData(swExportDataFileType_e.swExportPdfData), ExportPdfData)
        If pdfExportData Is Nothing Then
            ConsoleView.AddMessage("Failed to create PDF export data.", Color.Red)
            Exit Sub
        End If
        Dim E As Long = 0
        Dim W As Long = 0

        outputFolder = If(String.IsNullOrWhiteSpace(outputFolder), SWFunctions.ModelDoc_GetDocFolderPath(swModel), outputFolder)
        ' outputFolder is ByRef down from ExportSheetsFromDrawing's own copy. The resolved folder
        ' carries over to later sheets of the same drawing but never reaches OUTPUT_FOLDER.
        If Not outputFolder.EndsWith("\") Then outputFolder = outputFolder & "\"

        pdfExportData.ExportAs3D = False
        pdfExportData.ViewPdfAfterSaving = False
        ' A sheet set that can't be applied skips only this file. The loop carries on with the
        ' next sheet or drawing.
        If Not pdfExportData.SetSheets(CInt(swExportDataSheetsToExport_e.swExportData_ExportSpecifiedSheets), CObj(expSheets)) Then
            ConsoleView.AddMessage($"Failed to configure sheets for PDF export: {swModel.GetPathName()}", Color.Red)
            Exit Sub
        End If

        Dim outputFileName As String

        If String.IsNullOrWhiteSpace(OUTPUT_FILENAME_CODE) Then
            outputFileName = decoderInstance.SW.DOC.Name
        Else
            outputFileName = MCD_ObjectHelper.Get_Decoded_Value(OUTPUT_FILENAME_CODE, decoderInstance)
            If String.IsNullOrWhiteSpace(outputFileName) Then
                outputFileName = decoderInstance.SW.DOC.Name
            End If
        End If
        ' Strips any folder part and the last extension, e.g. "Bracket.SLDDRW" gives "Bracket" and
        ' a decoded "Part.A.rev" gives "Part.A".
        outputFileName = Path.GetFileNameWithoutExtension(outputFileName)
        ' Per-sheet mode gets a sheet suffix so files don't overwrite each other, e.g. "Bracket"
        ' with sheet "Sheet1" gives "Bracket_Sheet1.pdf".
        If Not ALLSHEETS_ONEDOCUMENT AndAlso expSheets.Length = 1 Then outputFileName = outputFileName & "_" & ReplaceInvalidSheetSymbols(expSheets(0))

        Dim pdfFilePath As String = Path.Combine(outputFolder, outputFileName & ".pdf")
        CLib.Helpers.FolderHelper.EnsureDirectoryExists(pdfFilePath)

        ' A failed save is logged with the SolidWorks error and warning codes and doesn't stop the
        ' run.
        If Not swModel.Extension.SaveAs(pdfFilePath, CInt(swSaveAsVersion_e.swSaveAsCurrentVersion), CInt(swSaveAsOptions_e.swSaveAsOptions_Silent), CObj(pdfExportData), E, W) Then
            ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.FAILED_TO_SAVE_PDF_FILE_CONSOLE_MESSAGE}: {pdfFilePath} " & $"(Error: {E}, Warning: {W})", Color.Red)
        End If

    End Sub

    ''' <summary>
    ''' Export the model (Drawing or Part) document, containing only the specified sheets, to a .dwg file at the specified path
    ''' </summary>
    ''' <param name="swModel">The drawing model (active sheet)</param>
    ''' <param name="decoderInstance">The decoder instance used for the output filename</param>
    ''' <param name="outputFolder">The selected folder to save the new .dwg</param>
    ''' <param name="expSheets">The array of Sheet Names that should be exported</param>
    ''' <remarks>The output filename will have the following format"${outputFolder}{The decoded filename or document name}.dwg"</remarks>
    Private Sub ExportDwg(ByRef swModel As ModelDoc2, ByRef decoderInstance As MCDInstance_Model, ByRef outputFolder As String, ByRef expSheets() As String)
        ExportDrawingToCadFormat(swModel, decoderInstance, outputFolder, expSheets, ".dwg")
    End Sub

    ''' <summary>
    ''' Export the model (Drawing or Part) document, containing only the specified sheets, to a .dxf file at the specified path
    ''' </summary>
    ''' <param name="swModel">The drawing model (active sheet)</param>
    ''' <param name="decoderInstance">The decoder instance used for the output filename</param>
    ''' <param name="outputFolder">The selected folder to save the new .dxf</param>
    ''' <param name="expSheets">The array of Sheet Names that should be exported</param>
    ''' <remarks>The output filename will have the following format"${outputFolder}{The decoded filename or document name}.dxf"</remarks>
    Private Sub ExportDxf(ByRef swModel As ModelDoc2, ByRef decoderInstance As MCDInstance_Model, ByRef outputFolder As String, ByRef expSheets() As String)
        ExportDrawingToCadFormat(swModel, decoderInstance, outputFolder, expSheets, ".dxf")
    End Sub

    ''' <summary>
    ''' Exports the model (Drawing or Part) document, containing only the specified sheets (or only active sheet), to the specified format file
    ''' </summary>
    ''' <param name="swModel">The SW document (Drawing or Part.)</param>
    ''' <param name="decoderInstance">The decoder instance used for the output filename</param>
    ''' <param name="outputFolder">The selected folder to save the new file.</param>
    ''' <param name="expSheets"> The array of Sheet Names that should be exported</param>
    ''' <param name="extension">The extension of the output file (.dwg, .dxf, ...)</param>
    ''' <remarks>The output filename will have the following format"${outputFolder}{The decoded filename or document name}{extension}"</remarks>
    Private Sub ExportDrawingToCadFormat(ByRef swModel As ModelDoc2, ByRef decoderInstance As MCDInstance_Model, ByRef outputFolder As String, ByRef expSheets() As String, extension As String)
        outputFolder = If(String.IsNullOrEmpty(outputFolder), SWFunctions.ModelDoc_GetDocFolderPath(swModel), outputFolder)
        If Not outputFolder.EndsWith("\") Then outputFolder = outputFolder & "\"

        Dim E As Long
        Dim W As Long

        Dim outputFileName As String
        If String.IsNullOrWhiteSpace(OUTPUT_FILENAME_CODE) Then
            outputFileName = decoderInstance.SW.DOC.Name
        Else
            outputFileName = MCD_ObjectHelper.Get_Decoded_Value(OUTPUT_FILENAME_CODE, decoderInstance)
            If String.IsNullOrWhiteSpace(outputFileName) Then
                outputFileName = decoderInstance.SW.DOC.Name
            End If
        End If
        outputFileName = Path.GetFileNameWithoutExtension(outputFileName)
        ' Mirrors the PDF naming rule, so all three formats give the same base name for the same
        ' sheet.
        If Not ALLSHEETS_ONEDOCUMENT AndAlso expSheets.Length = 1 Then outputFileName = outputFileName & "_" & ReplaceInvalidSheetSymbols(expSheets(0))

        Dim CadFilePath As String = outputFolder & outputFileName & extension

        FolderHelper.EnsureDirectoryExists(CadFilePath)
        ' No export data is passed. In per-sheet mode the sheet is activated and the active-sheet-only
        ' option is used for this save, then the previous option is restored.
        Dim swDrw As DrawingDoc = TryCast(swModel, DrawingDoc)
        Dim oldDxfOpt As Integer = swApp.GetUserPreferenceIntegerValue(CInt(swUserPreferenceIntegerValue_e.swDxfMultiSheetOption))
        If Not ALLSHEETS_ONEDOCUMENT AndAlso expSheets.Length = 1 AndAlso swDrw IsNot Nothing Then
            swDrw.ActivateSheet(expSheets(0))
            swApp.SetUserPreferenceIntegerValue(CInt(swUserPreferenceIntegerValue_e.swDxfMultiSheetOption), CInt(swDxfMultisheet_e.swDxfActiveSheetOnly))
        End If
        If Not swModel.Extension.SaveAs(CadFilePath, CInt(swSaveAsVersion_e.swSaveAsCurrentVersion), CInt(swSaveAsOptions_e.swSaveAsOptions_Silent), Nothing, E, W) Then
            ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.FAILED_TO_SAVE_CAD_FILE_CONSOLE_MESSAGE}: {CadFilePath}", Color.Red)
        End If
        swApp.SetUserPreferenceIntegerValue(CInt(swUserPreferenceIntegerValue_e.swDxfMultiSheetOption), oldDxfOpt)
    End Sub

    ''' <summary>
    ''' The first three characters, meant for a drive prefix such as "X:\", are kept as they are. In
    ''' the rest, / : * ? " &lt; &gt; | become "_", e.g. "X:\a:b?c" gives "X:\a_b_c". Backslashes
    ''' are kept.
    ''' </summary>
    Function ReplaceInvalidPathSymbols(path As String) As String
        Dim SubPath As String = Strings.Right(path, Len(path) - Len("X:\"))
        Dim Start As String = Strings.Left(path, Len("X:\"))
        Dim arr() As String = {"/", ":", "*", "?", ChrW(34), "<", ">", "|"}
        For i As Integer = 0 To UBound(arr)
            SubPath = Replace(SubPath, CStr(arr(i)), "_")
        Next i
        ReplaceInvalidPathSymbols = Start & SubPath
    End Function

    ''' <summary>
    ''' Replaces every character not allowed in a file name with "_".
    ''' </summary>
    Private Function ReplaceInvalidSheetSymbols(name As String) As String
        For Each c As Char In Path.GetInvalidFileNameChars()
            name = name.Replace(c, "_"c)
        Next
        Return name
    End Function

    Public Sub CFG_DRWPathTextChanges(newPath As String)
        If SELECTED_DRWFOLDER <> newPath Then SELECTED_DRWFOLDER = newPath
        ' Relists the grid on every call, even when the path didn't change, and drops any ticks
        ' the user changed.
        ListSLDDRAWFiles(SELECTED_DRWFOLDER)
    End Sub

    Public Sub CFG_DESTINYPathTextChanges(newPath As String)
        ' Stored as typed. The trailing separator is added at Export time.
        If OUTPUT_FOLDER <> newPath Then OUTPUT_FOLDER = newPath
    End Sub

    Public Sub CFG_FILENAMECodeTextChanges(newFileName As String)
        If OUTPUT_FILENAME_CODE <> newFileName Then OUTPUT_FILENAME_CODE = newFileName
    End Sub

    Public Sub CFG_EXPORTAllSheetsOneDocumentChanges(newValue As Boolean)
        If ALLSHEETS_ONEDOCUMENT <> newValue Then ALLSHEETS_ONEDOCUMENT = newValue
    End Sub

    Public Sub CFG_EXPORTExtensionChanges(newExtension As String)
        EXPORT_EXTENSION = newExtension
    End Sub

    ''' <summary>
    ''' Replaces the designer header texts with the current locale's titles.
    ''' </summary>
    Private Sub exportDrawingsDirMenu_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.isToExport.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.IS_TO_EXPORT_COLUMN_TITLE
        Me.filePath.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.FILE_PATH_COLUMN_TITLE
        Me.fileName.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.FILENAME_COLUMN_TITLE
    End Sub

    Public Sub ListSLDDRAWFiles(Optional folderPath As String = Nothing)
        ' In VB a string compared to Nothing is also equal when it is "", so an empty argument
        ' also falls back to the stored folder.
        If folderPath = Nothing Then folderPath = CStr(SELECTED_DRWFOLDER)
        ' Cleared before the folder check, so an invalid folder leaves an empty grid.
        dgvFiles.Rows.Clear()

        If Not Directory.Exists(folderPath) Then
            ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportDrawingsDir.CONFIG_SELECTED_DRAWINGS_FOLDER_TITLE} {LocalesManager.CurrentLocale.SECTIONS.TOOLS.INVALID_TITLE}", Color.Red)
            Exit Sub
        End If

        ' Top directory only. The pattern matches the extension case-insensitively on Windows.
        For Each filePath As String In Directory.GetFiles(folderPath, "*.SLDDRW")
            Dim fileInfo As New System.IO.FileInfo(filePath)

            'Creates a new row to start adding information in
            Dim row As New DataGridViewRow

            'Creates the cell object for each category to be added
            Dim checkBoxCell As New DataGridViewCheckBoxCell
            Dim pathCell As New DataGridViewTextBoxCell
            Dim nameCell As New DataGridViewTextBoxCell

            'Assigns each objects Values according to the fileinfo object
            checkBoxCell.Value = True
            pathCell.Value = CStr(fileInfo.FullName)
            nameCell.Value = CStr(fileInfo.Name)

            'Adds each object to the cells of the row
            row.Cells.Add(checkBoxCell)
            row.Cells.Add(pathCell)
            row.Cells.Add(nameCell)

            dgvFiles.Rows.Add(row)
        Next
    End Sub

    Private Sub dgvFiles_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFiles.CellContentClick

    End Sub
End Class
