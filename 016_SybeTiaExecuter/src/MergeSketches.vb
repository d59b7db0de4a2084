' Merges the sketches selected in an open part or assembly into one 3D sketch, and reports
' progress and errors to a progress console. Execute checks the active document and calls
' MergeSelectedSketches. That method gathers the segments of every selected sketch through
' GetSelectedSketchSegments and converts them into an active 3D sketch, then may delete the
' sources and rename the result. Load must run first, because it supplies the application object
' that Execute reads the active document from. SetCurrentConfig fills the two option fields that
' control the delete and rename steps.
Imports SybeTia.CCLib.Const
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Helpers
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<Guid("75470D88-24D6-4A36-AE37-6AEE68181269")>
Public Class MergeSketches
    Implements IMCETool

    Dim SwApp As SldWorks

    Public Property _ConsoleView As New MCEProgressConsole(5)
    Private CurrentConfig As MCEToolConfig
    ''' <summary>
    ''' These two fields take the option values read by SetCurrentConfig; until it runs, the sources
    ''' are kept and the result is named MergedSketch.
    ''' </summary>
    Dim DELETE_SOURCE_SKETCHES As Boolean = False
    Dim NEW_SKETCH_NAME As String = "MergedSketch"

    Private _ToolData As CLib.Models.Tool

    Public Property ToolData As CLib.Models.Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As CLib.Models.Tool)
            ' The incoming title is always replaced with this tool's localized title before the
            ' value is stored.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.MergeSketches.TITLE
            _ToolData = value
        End Set
    End Property

    Public Property _ConfigView As New toolSettingsMenu(Me)

    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE,
            .Properties = New List(Of MCProperty) From {
                New MCProperty() With {.Name = "DELETE_SOURCES_SKETCHES", .Type = MCPropertyType_e.Boolean, .Value = False},
                New MCProperty() With {.Name = "NEW_SKETCH_NAME", .Type = MCPropertyType_e.Text, .Value = "MergedSketch"}
            }
        }
    End Function

    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()

        Try
            ' If Load has not been called, SwApp is Nothing and this line throws, and the Catch
            ' below reports that as an error message.
            Dim mModel As ModelDoc2 = SwApp.ActiveDoc

            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_VERIFYING_CURRENT_DOCUMENT_MESSAGE, Nothing)

            ' Only parts and assemblies are accepted; a missing document or any other document
            ' type gets a message instead.
            If Not mModel Is Nothing AndAlso (mModel.GetType = swDocumentTypes_e.swDocASSEMBLY Or mModel.GetType = swDocumentTypes_e.swDocPART) Then

                MergeSelectedSketches(mModel)

            Else
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY), Nothing)
            End If

        Catch ex As Exception
            _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Color.Red)
        End Try

        ' Finish runs after both the normal path and the caught-exception path.
        _ConsoleView.Finish()
    End Sub


    Public Sub MergeSelectedSketches(model As ModelDoc2)
        Dim Invalid As Boolean = False

        ' An active sketch becomes the merge target, so an active 2D sketch stops the tool; with
        ' no active sketch or an active 3D sketch the tool goes on.
        If Not model.SketchManager.ActiveSketch Is Nothing Then
            If model.SketchManager.ActiveSketch.Is3D = False Then
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.MergeSketches.ONLY_3D_SKETCHES_IS_SUPPORTED_AS_TARGET_SKETCH_ERROR_CONSOLE_MESSAGE, Color.Red)
                Invalid = True
            End If
        End If

        If Invalid Then
            Exit Sub
        End If

        Dim feat As Feature
        Dim sketches As Object = Nothing
        ' sketches receives the selected sketch features by reference; the returned segment array
        ' is Nothing when no selected sketch had segments.
        Dim vSketchSegments = GetSelectedSketchSegments(model, sketches)
        Dim merged As Boolean = False

        If vSketchSegments Is Nothing Then
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.MergeSketches.SELECTING_SKETCHES_FAILURE_ERROR_CONSOLE_MESSAGE, Color.Red)
            Exit Sub
        End If

        ' The selection is already captured in arrays, so clearing it before opening a new 3D
        ' sketch loses nothing; the segments are reselected below.
        If model.SketchManager.ActiveSketch Is Nothing Then
            model.ClearSelection2(True)
            model.SketchManager.Insert3DSketch(True)
        End If

        ' MultiSelect2 returns how many objects it selected, and the merge runs only if that count
        ' equals the array length; for example, 3 segments give UBound 2, so 3 must come back.
        If model.Extension.MultiSelect2(vSketchSegments, False, Nothing) = UBound(vSketchSegments) + 1 Then
            ' Converts the selected segments into the active 3D sketch, and feat then keeps that
            ' sketch so it can be renamed after the sketch is closed.
            model.SketchManager.SketchUseEdge3(False, False)
            merged = True

            feat = model.SketchManager.ActiveSketch

            ' Removes every relation in the merged sketch, including any that tie the converted
            ' entities to the source sketches.
            model.SketchManager.ActiveSketch.RelationManager.DeleteAllRelations()

            ' Insert3DSketch toggles, so this call closes the 3D sketch that was either opened
            ' above or already active.
            model.SketchManager.Insert3DSketch(True)
        Else
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.MergeSketches.SELECTING_SKETCHES_FAILURE_ERROR_CONSOLE_MESSAGE, Color.Red)
        End If

        ' This step runs only if the merge above succeeded. swDelete_Children also deletes
        ' features that depend on the source sketches.
        If DELETE_SOURCE_SKETCHES AndAlso merged Then
            ' Uses the same count check as for the segments: every source sketch feature must be
            ' reselected before the delete runs.
            If model.Extension.MultiSelect2(sketches, False, Nothing) = UBound(sketches) + 1 Then
                model.Extension.DeleteSelection2(swDeleteSelectionOptions_e.swDelete_Children)

            Else
                _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.MergeSketches.SELECTING_SKETCHES_TO_DELETE_FAILURE_ERROR_CONSOLE_MESSAGE, Color.Red)
            End If
        End If

        ' feat stays Nothing when the merge failed, and an empty configured name keeps the name
        ' the sketch already has.
        If Not feat Is Nothing Then
            If Not NEW_SKETCH_NAME = "" Then
                feat.Name = NEW_SKETCH_NAME
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the current selection and returns one flat array of the segments of every selected
    ''' sketch, in selection order; vSketches receives the sketch features themselves.
    ''' </summary>
    Function GetSelectedSketchSegments(model As ModelDoc2, ByRef vSketches As Object) As Object
        Dim i As Integer
        Dim j As Integer
        Dim vSketchBits As Object
        Dim Feat As Feature
        Dim vSketchSegments() As SketchSegment
        Dim vSelMgr As SelectionMgr
        Dim vSketchArr() As Feature
        Dim bSketchSeg As Boolean
        Dim bSketch As Boolean

        bSketch = False
        bSketchSeg = False
        vSelMgr = model.SelectionManager
        ' Selection indices start at 1, and a mark of -1 counts and reads selections whatever
        ' their mark; entries that are not sketches are skipped.
        For i = 1 To vSelMgr.GetSelectedObjectCount2(-1)

            If vSelMgr.GetSelectedObjectType3(i, -1) = swSelectType_e.swSelSKETCHES Then

                Feat = vSelMgr.GetSelectedObject6(i, -1)

                ' The flag records whether the array is allocated yet; each later sketch grows it
                ' by one with ReDim Preserve, which keeps earlier entries.
                If Not bSketch Then
                    bSketch = True
                    ReDim vSketchArr(0 To 0)
                Else
                    ReDim Preserve vSketchArr(UBound(vSketchArr) + 1)
                End If
                vSketchArr(UBound(vSketchArr)) = Feat

                'Get all of the sketch segments for this Feat
                vSketchBits = CType(CType(Feat, IFeature).GetSpecificFeature2, ISketch).GetSketchSegments

                'Create an array of the sketch segments
                If Not vSketchBits Is Nothing Then
                    ' Segments are appended the same way, so two sketches with 2 and 3 segments
                    ' give an array of 5.
                    For j = 0 To UBound(vSketchBits)
                        If Not bSketchSeg Then
                            ReDim vSketchSegments(0 To 0)
                            bSketchSeg = True
                        Else
                            ReDim Preserve vSketchSegments(UBound(vSketchSegments) + 1)
                        End If
                        vSketchSegments(UBound(vSketchSegments)) = vSketchBits(j)
                    Next j
                End If
            End If

        Next
        ' vSketches is left unchanged when no sketch was selected.
        If bSketch Then
            vSketches = vSketchArr
        End If
        GetSelectedSketchSegments = vSketchSegments
    End Function

#Region "Interface Definitions"

    Public Sub Load(SwApp As SldWorks) Implements IMCETool.Load
        Me.SwApp = SwApp
    End Sub

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
        CurrentConfig = config

        ' The key DELETE_SOURCES_SKETCHES must match the name used in GetDefaultConfig exactly.
        DELETE_SOURCE_SKETCHES = CurrentConfig.GetPropertyValue("DELETE_SOURCES_SKETCHES", False)
        NEW_SKETCH_NAME = CurrentConfig.GetPropertyValue("NEW_SKETCH_NAME", False)
    End Sub

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.MergeSketches
    End Function
#End Region
End Class
