' Deletes equations from the active part or assembly and from every loaded component model beneath
' it: either all of them or only those whose evaluation fails, depending on DELETE_BROKEN_ONLY.
' Execute checks the document type and asks for confirmation only in delete-all mode. It then
' either cleans the active model directly or walks the component tree through TraverseComponent,
' which calls DeleteEquationsFromModel for each loaded model, with IsEquationBroken judging each
' equation. The hasDeleted field records whether anything was removed, so Execute rebuilds once at
' the end. SetCurrentConfig replaces the True default of DELETE_BROKEN_ONLY before a run.
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Models.Locales
Imports SybeTia.CCLib.Models.Locales.SECTIONS.TOOLS
Imports SybeTia.CLib.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<System.Runtime.InteropServices.Guid("DA3C0D44-6041-4F4F-B33E-11DBDB3B5123")>
Public Class DeleteAllEquations
    Implements IMCETool

    ''' <summary>
    ''' Starts as True, matching GetDefaultConfig, until SetCurrentConfig replaces it; that method
    ''' falls back to False when the property is missing.
    ''' </summary>
    Dim DELETE_BROKEN_ONLY As Boolean = True
    Dim swApp As SldWorks
    Dim swModel As ModelDoc2
    Dim swEqMgr As EquationMgr

    ''' <summary>
    ''' Shared across a run: the part path sets it ByRef through DeleteEquationsFromModel,
    ''' TraverseComponent raises it to True, and Execute reads it to decide on a rebuild.
    ''' </summary>
    Dim hasDeleted As Boolean

    Dim _ToolData As Tool

    Public Property ToolData As Tool Implements IMCETool.ToolData
        Set(value As Tool)
            ' Any incoming title is overwritten with the localized one before the tool data is
            ' stored.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteAllEquations.TITLE
            _ToolData = value
        End Set
        Get
            Return _ToolData
        End Get
    End Property
    Public Property _ConsoleView As New MCEProgressConsole(5)
    Public Property CurrentConfig As MCEToolConfig
    Public Property _ConfigView As New toolSettingsMenu(Me)

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty With {
                    .Name = "DELETE_BROKEN_ONLY",
                    .Type = MCPropertyType_e.Boolean,
                    .Value = True
                }
            }
        }
    End Function


    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function

    Public Sub Load(swApp As SldWorks) Implements IMCETool.Load
        Me.swApp = swApp
    End Sub

    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        Try
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE)
            swModel = swApp.ActiveDoc
            ' A missing active document makes this call throw, and the Catch block reports it;
            ' document types other than part and assembly fall through without any deletion.
            Select Case swModel.GetType
                Case swDocumentTypes_e.swDocASSEMBLY, swDocumentTypes_e.swDocPART
                    _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_SUCCEED_MESSAGE)
                    _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteAllEquations.ASKING_PERMISSION_TO_CONTINUE_CONSOLE_MESSAGE)

                    ' OrElse short-circuits, so the confirmation box appears only in delete-all
                    ' mode, and any reply other than 6 ends the run without deleting.
                    If DELETE_BROKEN_ONLY OrElse swApp.SendMsgToUser2(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteAllEquations.ASKING_PERMISSION_TO_CONTINUE_QUESTION, 3, 5) = 6 Then
                        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteAllEquations.PERMISSION_GRANTED_MESSAGE, Color.Blue)

                        ' asm doc
                        If swModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                            Dim swAssy As AssemblyDoc = swModel
                            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteAllEquations.CLEANING_MEMORY_DATA_MESSAGE, Color.Blue)
                            ' Resolving lightweight components lets the traversal reach their
                            ' models through GetModelDoc2, which skips components that have no
                            ' loaded model.
                            swAssy.ResolveAllLightWeightComponents(True)
                            ' Progress is scaled to the component count because TraverseComponent
                            ' adds one step per visited component.
                            _ConsoleView.Reset(swAssy.GetComponentCount(False))
                        End If

                        ' feature manager
                        Dim swFeatMgr As FeatureManager = swModel.FeatureManager

                        ' root component
                        Dim swRootComp As Component2
                        Dim swConf As Configuration

                        swConf = swModel.GetActiveConfiguration
                        swRootComp = swConf.GetRootComponent3(True)


                        ' With no root component, the active model's own equations are deleted
                        ' directly and the shared flag is passed ByRef. Otherwise the traversal
                        ' starts at the root and descends through every child.
                        If swRootComp Is Nothing Then
                            DeleteEquationsFromModel(swModel, hasDeleted)
                        Else
                            TraverseComponent(swRootComp, 1)
                        End If

                    End If
            End Select

            If hasDeleted Then
                ' The model is rebuilt once after all deletions instead of once per component.
                swModel.ForceRebuild3(False)
            End If


        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try
        ' Placed after the Try block, so the console is finished on both success and failure.
        _ConsoleView.Finish()

    End Sub

    ''' <summary>
    ''' Cleans one model's equation manager and reports through hasDeleted whether that model lost
    ''' any equation; the flag is reset first, so it never carries over from a previous call.
    ''' </summary>
    Public Sub DeleteEquationsFromModel(model As ModelDoc2, ByRef hasDeleted As Boolean)
        swEqMgr = model.GetEquationMgr

        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteAllEquations.PROCESSING_EQUATIONS_MESSAGE)

        hasDeleted = False

        ' part/asm equations
        For i = swEqMgr.GetCount - 1 To 0 Step -1
            ' Or does not short-circuit, so IsEquationBroken is still evaluated in delete-all
            ' mode.
            If Not DELETE_BROKEN_ONLY Or IsEquationBroken(swEqMgr, i) Then
                swEqMgr.Delete(i)
                hasDeleted = True
            End If
        Next

        If hasDeleted Then
            ' Only marks the document as modified; nothing is saved here.
            model.SetSaveFlag()
        End If

    End Sub

    ''' <summary>
    ''' Visits a component, then each child recursively and depth first, deleting equations from
    ''' every component whose model is loaded. nLevel grows by one per level.
    ''' </summary>
    Public Sub TraverseComponent(swComp As Component2, nLevel As Long)
        Dim vChildComp As Object
        Dim swChildComp As Component2
        ' This local shadows the swModel field, so the field still holds the active document that
        ' Execute rebuilds.
        Dim swModel As ModelDoc2
        Dim i As Long
        Dim sPadStr As String

        Dim hasDeletedEqs As Boolean

        For i = 0 To nLevel - 1
            sPadStr = sPadStr & "  "
        Next i

        _ConsoleView.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteAllEquations.STARTING_PROCESSING_DOCUMENT_MESSAGE}: {swComp.GetPathName}")
        _ConsoleView.AddStep()

        ' A component without a loaded model returns Nothing and is skipped, but its children are
        ' still visited below.
        swModel = swComp.GetModelDoc2

        ' delete equations
        If Not swModel Is Nothing Then
            DeleteEquationsFromModel(swModel, hasDeletedEqs)
        End If
        ' This only ever sets the shared flag to True, so a single component with deletions is
        ' enough to trigger the rebuild.
        If hasDeletedEqs Then hasDeleted = True

        vChildComp = swComp.GetChildren()
        If Not vChildComp Is Nothing Then
            For i = 0 To UBound(vChildComp)
                swChildComp = vChildComp(i)
                TraverseComponent(swChildComp, nLevel + 1)
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Value is read only for its effect on Status, which is checked right after, so the two steps
    ''' must stay in this order; a Status of -1 counts as broken.
    ''' </summary>
    Public Function IsEquationBroken(eqMgr As EquationMgr, index As Integer) As Boolean
        Dim value
        value = eqMgr.Value(index)

        IsEquationBroken = (eqMgr.Status = -1)
    End Function

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config
        ' A missing property yields False, which means deleting every equation after confirmation,
        ' unlike the True default of the field and of GetDefaultConfig.
        DELETE_BROKEN_ONLY = CurrentConfig.GetPropertyValue("DELETE_BROKEN_ONLY", False)
    End Sub

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.DeleteAllEquations
    End Function
End Class
