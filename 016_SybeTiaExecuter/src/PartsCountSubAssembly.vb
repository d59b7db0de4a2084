' Adds a column to a selected SolidWorks bill of materials in which each row's value is its
' quantity multiplied by the quantities of its parent rows in the item-number hierarchy. The host
' passes in the application through Load and the two column titles through SetCurrentConfig, and
' both must happen before Execute. Execute checks the configuration and the active document, then
' calls DisplayTableColumnProps. That method finds the quantity and accumulated columns and
' unhides hidden rows and columns, recording their indices in shared fields. Execute then writes
' the products and re-hides the recorded indices, reporting progress and errors to the console
' view.
Imports System.Windows.Forms
Imports SybeTia.CCLib
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<System.Runtime.InteropServices.Guid("BE4C71EB-4E4E-4EAD-BBF4-AD5BFCD4A19F")>
Public Class PartsCountSubAssembly : Implements IMCETool
    '***************************************************************
    'Variable declaration
    '***************************************************************
    Private swApplication As SldWorks
    Private swModel As ModelDoc2
    Private boolstatus As Boolean
    Private SelMgr As SelectionMgr
    Private theTableAnnotation As TableAnnotation
    Private SelObjType, TableAnnotationType As Long
    Private ColumnQTYName, AccumulatedQuantityColumnName As String
    Private PosQTY As Integer
    Private AlreadyColumn As Boolean
    ''' <summary>
    ''' Up to 11 hidden column indices and 201 hidden row indices can be recorded; one more makes
    ''' DisplayTableColumnProps throw, and the Catch in Execute reports it.
    ''' </summary>
    Private HiddenColumn(10) As Integer, CountHiddenColumn As Integer
    Private HiddenRow(200) As Long, CountHiddenRow As Long
    Private CurrentConfig As MCEToolConfig
    Public Property _ConsoleView As New MCEProgressConsole(5)

    Private _ToolData As Tool

    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As Tool)
            ' Whatever title the host set is replaced with the localized tool title before the
            ' value is stored.
            value.Title = CType(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly, CLib.Models.Locales.SECTIONS.TOOLS.MCToolLocaleBase).TITLE
            _ToolData = value
        End Set
    End Property

    Public Property _ConfigView As New toolSettingsMenu(Me)

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        ' The settings view gets the host's configuration list before it is returned for display.
        _ConfigView.SetCfgs(cfgs)

        Return _ConfigView
    End Function

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        ' The property names here are the keys SetCurrentConfig reads, so renaming one breaks the
        ' lookup there.
        Return New MCEToolConfig With {
            .Name = Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                                    New MCProperty With {
                                        .Name = "COLUMN_QUANTITY_NAME",
                                        .Type = [Const].MCPropertyType_e.Text,
                                        .Value = "QTY."
                                    },
                                    New MCProperty With {
                                        .Name = "ACCUMULATED_QUANTITY_COLUMN_NAME",
                                        .Type = [Const].MCPropertyType_e.Text,
                                        .Value = "QTY ACU"
                                    }
            }
        }
    End Function

    Public Sub Execute() Implements IMCETool.Execute
        ' swApplication is set only by Load, so Execute called before Load fails here.
        swModel = swApplication.ActiveDoc
        _ConsoleView.Reset(10)
        Dim _configurationsValid As Boolean = True

        _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CONFIGURATIONS_DATA_CONSOLE_MESSAGE)
        ' Titles stay Nothing until SetCurrentConfig runs, and a blank title only marks the
        ' configuration invalid; the checks still continue.
        If String.IsNullOrEmpty(ColumnQTYName) OrElse String.IsNullOrWhiteSpace(ColumnQTYName) Then
            _ConsoleView.AddMessage($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.CONFIG_COLUMN_QUANTITY_NAME_TITLE} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.INVALID_TITLE}", Color.Red)
            _configurationsValid = False
        End If

        If String.IsNullOrEmpty(AccumulatedQuantityColumnName) OrElse String.IsNullOrWhiteSpace(AccumulatedQuantityColumnName) Then
            _ConsoleView.AddMessage($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.CONFIG_ACCUMULATED_QUANTITY_COLUMN_NAME_TITLE} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.INVALID_TITLE}", Color.Red)
            _configurationsValid = False
        End If

        _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CONFIGURATIONS_DATA_SUCCEED_CONSOLE_MESSAGE)

        _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)
        ' An invalid configuration, a missing document or a document that is neither an assembly
        ' nor a drawing all end the run in this branch.
        If Not _configurationsValid OrElse Not (swModel IsNot Nothing AndAlso (swModel.GetType() = swDocumentTypes_e.swDocASSEMBLY OrElse swModel.GetType() = swDocumentTypes_e.swDocDRAWING)) Then
            _ConsoleView.AddMessage(Helpers.ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(New swDocumentTypes_e() {swDocumentTypes_e.swDocDRAWING, swDocumentTypes_e.swDocASSEMBLY}), Color.Red)
        Else
            Try
                _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_SUCCEED_MESSAGE)
                _ConsoleView.AddStep()
                _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.VERIFYING_SELECTION_CONSOLE_MESSAGE)
                SelMgr = swModel.SelectionManager
                ' Only the first selected object is checked; -1 means any selection mark.
                SelObjType = SelMgr.GetSelectedObjectType3(1, -1)
                If SelObjType <> swSelectType_e.swSelANNOTATIONTABLES Then
                    _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.SELECTED_BOM_ERROR_CONSOLE_MESSAGE, Color.Red)
                Else
                    theTableAnnotation = SelMgr.GetSelectedObject6(1, -1)
                    Dim theBomTableAnnotation As IBomTableAnnotation = theTableAnnotation
                    TableAnnotationType = theTableAnnotation.Type
                    If TableAnnotationType <> swTableAnnotationType_e.swTableAnnotation_BillOfMaterials Then
                        _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.SELECTED_BOM_ERROR_CONSOLE_MESSAGE, Color.Red)
                    Else
                        ' These fields persist across runs, and DisplayTableColumnProps only sets
                        ' or appends to them, so they are cleared before each scan.
                        AlreadyColumn = False
                        PosQTY = -1
                        CountHiddenColumn = 0
                        CountHiddenRow = 0
                        _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.SELECTED_BOM_SUCCEED_CONSOLE_MESSAGE)
                        _ConsoleView.AddStep()
                        _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.SHOWING_COLUMNS_CONSOLE_MESSAGE)
                        ' This must run before the insertion below, because it sets PosQTY and
                        ' AlreadyColumn and records the hidden indices that are restored at the
                        ' end.
                        DisplayTableColumnProps(theTableAnnotation)
                        ' A table without the configured quantity column has nothing to accumulate.
                        If PosQTY < 0 Then Throw New ArgumentException($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.CONFIG_COLUMN_QUANTITY_NAME_TITLE} '{ColumnQTYName}' {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.INVALID_TITLE}")

                        _ConsoleView.AddStep()
                        _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.ADDING_A_NEW_COLUMN_IF_NOT_EXISTS_CONSOLE_MESSAGE)
                        If Not AlreadyColumn Then
                            ' The new column goes directly right of the quantity column, which is
                            ' why PosQTY + 1 addresses it from here on.
                            boolstatus = theTableAnnotation.InsertColumn2(swTableItemInsertPosition_e.swTableItemInsertPosition_After, PosQTY, AccumulatedQuantityColumnName, 0)
                            boolstatus = theTableAnnotation.SetColumnType2(PosQTY + 1, 0, True)
                            ' Hidden columns right of the quantity column move one place right,
                            ' e.g. with PosQTY = 3 a hidden column recorded at 5 is now at 6.
                            For j = 0 To CountHiddenColumn - 1
                                If HiddenColumn(j) > PosQTY Then HiddenColumn(j) += 1
                            Next
                        End If

                        _ConsoleView.AddMessage($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.COLUMN_TITLE} '{AccumulatedQuantityColumnName}' {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.SUCCESSFULLY_INSERTED_TITLE} ")
                        ' Nwordtmp keeps the latest quantity seen at each nesting depth 0 to 10,
                        ' carried across rows so that children can use their parents' values.
                        Dim Nwordtmp(10) As Integer
                        _ConsoleView.AddMessage($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.INSERTING_ACCUMULATED_COLUMN}
                                                        ({theTableAnnotation.RowCount} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ROW_OR_ROWS_TITLE})")
                        ' Row 0 is skipped as the title row, but a progress line is still printed
                        ' for it.
                        For i As Long = 0 To theTableAnnotation.RowCount - 1
                            If i <> 0 Then
                                Dim tmpLN As String = theTableAnnotation.Text(i, 0)
                                Dim tmpSearch As String = "."
                                Dim Nword As Integer = 0
                                ' The depth is the number of dots in the item number in column 0,
                                ' e.g. "2.1.3" has depth 2.
                                Dim NC As Integer = InStr(1, tmpLN, tmpSearch)
                                While (NC > 0)
                                    Nword += 1
                                    NC = InStr(NC + 1, tmpLN, tmpSearch)
                                End While
                                ' The quantity text is converted implicitly to Integer; empty or
                                ' non-numeric text, or a depth above 10, throws and is reported by
                                ' the Catch.
                                Nwordtmp(Nword) = theTableAnnotation.Text(i, PosQTY)
                                Dim QTYTab = 1
                                ' For example, rows "2" qty 3, "2.1" qty 4 and "2.1.3" qty 2 give
                                ' 3, 3*4 = 12 and 3*4*2 = 24, since the parent rows came earlier
                                ' and filled depths 0 and 1.
                                For w = 0 To Nword
                                    QTYTab *= Nwordtmp(w)
                                Next
                                theTableAnnotation.Text2(i,
                                                         (PosQTY + 1),
                                                         True) = QTYTab
                            End If
                            _ConsoleView.AddMessage($"{Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.INSERTED_TITLE} {i + 1} / {theTableAnnotation.RowCount} {Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ROW_OR_ROWS_TITLE}) ")

                        Next
                        _ConsoleView.AddStep()
                        _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.PartsCountSubAssembly.INSERTION_FINISHED_CONSOLE_MESSAGE)

                        _ConsoleView.AddMessage(Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS)
                        ' This re-hides the columns and rows that DisplayTableColumnProps unhid,
                        ' using the indices it recorded (a column right of the inserted one is
                        ' recorded one further on). On an exception this step is skipped and
                        ' they stay visible.
                        If CountHiddenColumn = 1 Then
                            theTableAnnotation.ColumnHidden(HiddenColumn(0)) = True
                        ElseIf CountHiddenColumn > 1 Then
                            For j = 0 To CountHiddenColumn - 1
                                theTableAnnotation.ColumnHidden(HiddenColumn(j)) = True
                            Next
                        End If
                        If CountHiddenRow = 1 Then
                            theTableAnnotation.RowHidden(HiddenRow(0)) = True
                        ElseIf CountHiddenRow > 1 Then
                            For k As Integer = 0 To CInt(CountHiddenRow - 1)
                                theTableAnnotation.RowHidden(HiddenRow(k)) = True
                            Next
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Hidden rows and columns may stay unhidden here, and the run still reaches Finish
                ' below.
                _ConsoleView.AddMessage(Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
            End Try
        End If

        ' Every path, including a failed check or an exception, ends the console run here.
        _ConsoleView.Finish()
    End Sub

    ''' <summary>
    ''' Scans every column, including hidden ones, to find the configured titles, then unhides every
    ''' hidden column and row while recording its index for Execute to restore.
    ''' </summary>
    Sub DisplayTableColumnProps(ByVal theTableAnnotation As TableAnnotation)

        For i As Long = 0 To theTableAnnotation.TotalColumnCount - 1
            theTableAnnotation.GetColumnType2(i, True)
            Dim strColumntitle As String = theTableAnnotation.GetColumnTitle2(i, True)
            ' Text up to and including the first ">" is removed, e.g. "<x>QTY." becomes "QTY.";
            ' with no ">", InStr returns 0 and the whole title is kept.
            strColumntitle = Right(strColumntitle, Len(strColumntitle) - InStr(1, strColumntitle, ">", CompareMethod.Text))
            If strColumntitle = ColumnQTYName Then
                ' No Exit For here, so when several columns match, the last one wins.
                PosQTY = i
            End If
            If strColumntitle = AccumulatedQuantityColumnName Then
                AlreadyColumn = True
            End If
            ' CBool(1) is True and CBool(0) is False, so this tests hidden and then unhides.
            If theTableAnnotation.ColumnHidden(i) = CBool(1) Then
                HiddenColumn(CountHiddenColumn) = i
                theTableAnnotation.ColumnHidden(i) = CBool(0)
                CountHiddenColumn += 1
            End If
        Next

        ' Rows are unhidden so Execute can write into them, and they are re-hidden afterwards from
        ' HiddenRow.
        For i As Long = 0 To theTableAnnotation.TotalRowCount - 1
            If theTableAnnotation.RowHidden(i) = CBool(1) Then
                HiddenRow(CountHiddenRow) = i
                theTableAnnotation.RowHidden(i) = CBool(0)
                CountHiddenRow += 1
            End If
        Next
    End Sub

    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        ' Keeps the application so that Execute can read the active document from it.
        swApplication = SwApp
    End Sub

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        ' Both titles are read with the keys defined in GetDefaultConfig, and Execute checks them
        ' for blanks.
        CurrentConfig = config
        ColumnQTYName = CurrentConfig.GetPropertyValue("COLUMN_QUANTITY_NAME", False)
        AccumulatedQuantityColumnName = CurrentConfig.GetPropertyValue("ACCUMULATED_QUANTITY_COLUMN_NAME", False)
    End Sub
End Class
