' Hides reference geometry and sketches in the active SolidWorks part or assembly, limited to the
' feature types whose bits are set in the selection control's bitmask. Execute checks the document
' type, collects matching visible features into colFeatures through TraverseModelFeatures and
' TraverseFeatureFeatures, and hides them in batches with BlankFeaturesInCollection. For an
' assembly it then walks the component tree once per distinct file-and-configuration tag, collects
' each component's features and hides them through the top-level document. Load must run before
' Execute so swApp is set, and progress and errors go to the console view.
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Models
Imports SybeTia.CCLib.Models.Locales
Imports SybeTia.CLib.Models
Imports SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

<Guid("B21DBDCA-E8BC-4F1C-AF31-EFCA02FFCFEF")>
Public Class BlankDatums
    Implements IMCETool
    ''' <summary>
    ''' colCompList maps each component tag to itself and serves as the lookup set for removing
    ''' duplicates; colComponents holds the matching components under the same keys; colFeatures
    ''' holds features waiting to be hidden.
    ''' </summary>
    Dim colCompList As New Collection
    Dim colComponents As New Collection
    Dim colFeatures As New Collection

    ''' <summary>
    ''' Bitmask from the selection control, where each bit matches one value returned by
    ''' FeatureTypeValue; TestFeatureType reads it during every traversal.
    ''' </summary>
    Dim SelFilter As Long
    Public Property swApp As SldWorks
    Public Property userControlFeatSelection As userControlFeatureSelecion = New userControlFeatureSelecion()
    Public Property _ConsoleView As MCEProgressConsole = New MCEProgressConsole(5)
    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me)
    Public Function GetConfigView(ByVal cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function

    Private _ToolData As Tool
    Public Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As Tool)
            ' Any title already on the incoming Tool is replaced by the localized tool title
            ' before the value is stored.
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.TITLE
            _ToolData = value
        End Set
    End Property

    Public Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig() With {
            .Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE
        }
    End Function

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _ConsoleView
    End Function

    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return userControlFeatSelection
    End Function

    Public Sub Execute() Implements IMCETool.Execute
        _ConsoleView.Reset()
        ' The collections hold the last run's features and released components: each run starts
        ' empty.
        colCompList.Clear()
        colComponents.Clear()
        colFeatures.Clear()
        ' The filter must be captured before any traversal, because TestFeatureType reads
        ' SelFilter for every feature it visits.
        SelFilter = userControlFeatSelection.SelectSum

        If userControlFeatSelection.OKFlag = True Then
            Dim swDoc As ModelDoc2
            Dim swConf As Configuration = Nothing

            swDoc = SWFunctions.ModelDoc_getDoc(swApp, Me)
            If swDoc IsNot Nothing Then swConf = swDoc.GetActiveConfiguration

            If swDoc Is Nothing Then
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments({swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY}), Drawing.Color.Red)

            ElseIf swDoc.GetType = swDocumentTypes_e.swDocPART Then
                _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DetectedFileType(swDocumentTypes_e.swDocPART))
                ' In a part, collecting and hiding happen in one pass over the document's own
                ' feature tree.
                TraverseModelFeatures(swApp, swDoc, colFeatures, 0)
                BlankFeaturesInCollection(colFeatures, swDoc)

            Else
                If swDoc.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                    Dim swAsm As AssemblyDoc
                    swAsm = swDoc
                    ' The progress total is the full component count (False means not only
                    ' top-level), while AddStep below runs once for each distinct component tag.
                    _ConsoleView.Reset(swAsm.GetComponentCount(False))
                    _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.DetectedFileType(swDocumentTypes_e.swDocASSEMBLY))
                    Try
                        Dim swRootComp As Component2
                        Dim TStart As Single

                        swRootComp = swConf.GetRootComponent()

                        TStart = CSng(DateAndTime.Timer)

                        'Do return List of features in Components
                        TraverseModelFeatures(swApp, swDoc, colFeatures, 1)
                        BlankFeaturesInCollection(colFeatures, swDoc)

                        'Do return list of components
                        TraverseComponent(swApp, swDoc, swRootComp, 1)

                        Dim corrIndex As Long = 0
                        ' Cleared so the features already hidden at the top level are not selected
                        ' again together with the component features.
                        colFeatures.Clear()
                        For Each cmp As Component2 In colComponents
                            corrIndex = corrIndex + 1
                            _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, New Dictionary(Of String, String) From {{"TARGET_NAME", cmp.Name2}}))
                            ' The component's model document is passed only for the null check in
                            ' TraverseFeatureFeatures; when it is Nothing, no features of that
                            ' component are collected.
                            TraverseComponentFeatures(swApp, mCompModelDoc(cmp), cmp, colFeatures, 1)
                            _ConsoleView.AddStep()
                            SWFunctions.ReleaseCom(cmp)
                            cmp = Nothing
                        Next
                        ' All component features gathered in the loop are hidden in one batched
                        ' pass through the top-level assembly document.
                        BlankFeaturesInCollection(colFeatures, swDoc)
                        SWFunctions.ReleaseCom(swRootComp)
                        swRootComp = Nothing
                    Catch ex As Exception
                        _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_ERROR_MESSAGE & ex.Message, Drawing.Color.Red)
                    End Try
                Else
                    _ConsoleView.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments({swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY}), Drawing.Color.Red)

                End If
                SWFunctions.ReleaseCom(swConf)
                swConf = Nothing
                SWFunctions.ReleaseCom(swDoc)
                swDoc = Nothing

            End If
        Else
            _ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.INVALID_SELECTION, Drawing.Color.Red)
        End If
        _ConsoleView.Finish()
    End Sub

    ''' <summary>
    ''' Example: with SelFilter = 6, a RefPlane gives 2, and 6 And 2 = 2, so the result is True; a
    ''' RefPoint gives 8, and 6 And 8 = 0, so the result is False. Unrecognized types give 0 and
    ''' always fail.
    ''' </summary>
    Function TestFeatureType(ByVal inFeat As Feature) As Boolean
        Dim featType As String
        Dim featValue As Long

        featType = inFeat.GetTypeName
        featValue = FeatureTypeValue(featType)
        If (SelFilter And featValue) <> 0 Then
            TestFeatureType = True
        Else
            TestFeatureType = False
        End If
    End Function

    ''' <summary>
    ''' Each recognized type name maps to its own power of two, so values from several types can be
    ''' combined in one mask without overlap; any other name maps to 0.
    ''' </summary>
    Function FeatureTypeValue(ByVal inTypeName As String) As Long

        Select Case inTypeName
            Case "OriginProfileFeature"
                FeatureTypeValue = 1
            Case "RefPlane"
                FeatureTypeValue = 2
            Case "RefAxis"
                FeatureTypeValue = 4
            Case "RefPoint"
                FeatureTypeValue = 8
            Case "CoordSys"
                FeatureTypeValue = 16
            Case "ProfileFeature"
                FeatureTypeValue = 32
            Case "3DProfileFeature"
                FeatureTypeValue = 64
            Case "3DSplineCurve"
                FeatureTypeValue = 128
            Case "CompositeCurve"
                FeatureTypeValue = 256
            Case "Helix"
                FeatureTypeValue = 512

            Case Else
                FeatureTypeValue = 0
        End Select
    End Function

    Sub AddFeatureToCollection(ByVal inFeature As Feature, ByVal inCol As Collection)

        Dim tmpFeat As Feature
        tmpFeat = inFeature
        ' The item is added without a key, so a feature reached twice is stored twice.
        inCol.Add(tmpFeat)
        tmpFeat = Nothing

    End Sub

    ''' <summary>
    ''' Returns False when the collection is Nothing, because the function result is never assigned
    ''' on that path.
    ''' </summary>
    Public Function HandleInCollection(ByVal inHandle As String, _
            ByVal inCol As Collection) As Boolean

        Dim tmpStr As String
        Dim tmpRef As Object

        If inCol Is Nothing Then Exit Function

        ' A missing key raises an error in Item; it is suppressed, both locals stay unset, and the
        ' test below then returns False.
        On Error Resume Next

        tmpStr = inCol.Item(inHandle)
        tmpRef = inCol.Item(inHandle)

        If tmpStr = "" And tmpRef Is Nothing Then
            HandleInCollection = False
        Else
            HandleInCollection = True
        End If

        tmpRef = Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing when the component is Nothing.
    ''' </summary>
    Function mCompModelDoc(ByVal inComp As Component2) As ModelDoc2
        If Not inComp Is Nothing Then
            mCompModelDoc = inComp.GetModelDoc()
        End If
    End Function

    ''' <summary>
    ''' Example: a component from C:\p\bolt.sldprt using configuration Default gives
    ''' "bolt.sldprt||Default", so every instance of the same file in the same configuration shares
    ''' one tag.
    ''' </summary>
    Function mComponentTag(ByVal inComp As Component2) As String

        If Not inComp Is Nothing Then
            mComponentTag = mFileName(mCompModelDoc(inComp)) & _
                            "||" & _
                            inComp.ReferencedConfiguration()
        End If
    End Function

    Function mdAsm(ByVal inDoc As ModelDoc2) As AssemblyDoc
        mdAsm = inDoc
    End Function

    Function mDocPath(ByVal inDoc As ModelDoc2) As String
        If inDoc Is Nothing Then
            mDocPath = ""
        Else
            mDocPath = inDoc.GetPathName()
        End If
    End Function

    ''' <summary>
    ''' Scans backward for the last \ or / and keeps what follows. Example: "C:\a\b.sldprt" has
    ''' length 13 and its last backslash at 5, giving Right(path, 8) = "b.sldprt". With no
    ''' separator, tmpLen ends at 0 and the whole path is returned.
    ''' </summary>
    Function mFileName(ByVal inDoc As ModelDoc2) As String
        Dim tmpPath As String
        Dim tmpFileName As String
        Dim tmpLen As Long

        If inDoc Is Nothing Then
            mFileName = ""
        Else
            tmpPath = inDoc.GetPathName()
            tmpLen = Len(tmpPath)
            Do While tmpLen >= 1
                If Mid(tmpPath, tmpLen, 1) = "\" Or Mid(tmpPath, tmpLen, 1) = "/" Then
                    Exit Do
                End If
                tmpLen = tmpLen - 1
            Loop
            tmpFileName = Right(tmpPath, Len(tmpPath) - tmpLen)

            mFileName = tmpFileName
        End If
    End Function

    Function mDocTitle(ByVal inDoc As ModelDoc2) As String

        mDocTitle = inDoc.GetTitle()
    End Function

    Function mDocType(ByVal inDoc As ModelDoc2) As Long
        ' Errors are suppressed, so a Nothing document yields 0.
        On Error Resume Next
        Dim tmpInt As Long = 0
        tmpInt = inDoc.GetType()
        mDocType = tmpInt

    End Function

    ''' <summary>
    ''' Selects the single feature, hides reference geometry and sketches in the current selection,
    ''' then deselects it; this only runs when the feature passes the type filter.
    ''' </summary>
    Sub BlankRefFeatures(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ByVal swFeat As Feature)
        If TestFeatureType(swFeat) Then
            swFeat.Select2(False, 0)
            swModel.BlankRefGeom()
            swModel.BlankSketch()
            swFeat.DeSelect()
        End If
    End Sub

    Sub TraverseFeatureFeatures(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ByVal swFeat As Feature, ByVal inFeatCol As Collection, ByVal nLevel As Long)
        Dim sFeatMsg As String
        Dim i As Long
        Dim subFeat As Feature
        Dim subsubFeat As Feature
        Dim subsubsubfeat As Feature

        If swApp Is Nothing Then
            Exit Sub
        End If
        If swModel Is Nothing Then
            Exit Sub
        End If
        If swFeat Is Nothing Then
            Exit Sub
        End If

        For i = 0 To nLevel
            sFeatMsg = sFeatMsg & "  "
        Next i

        ' The starting feature is added to the current selection unless it is the Annotations
        ' folder.
        If "Annotations" <> swFeat.Name() Then
            swFeat.Select2(True, 0)
        End If

        ' Walks the top-level chain with GetNextFeature and goes down at most three sub-feature
        ' levels; deeper sub-features are not examined. A feature is collected only when it passes
        ' the type filter and its Visible value is 2 or 3.
        Do While Not swFeat Is Nothing

            If TestFeatureType(swFeat) = True And (swFeat.Visible = 2 Or _
                swFeat.Visible = 3) Then
                AddFeatureToCollection(swFeat, inFeatCol)
            End If

            subFeat = swFeat.GetFirstSubFeature()

            Do While Not subFeat Is Nothing
                If TestFeatureType(subFeat) = True And _
                    (subFeat.Visible = 2 Or _
                    subFeat.Visible = 3) Then
                    AddFeatureToCollection(subFeat, inFeatCol)
                End If

                subsubFeat = subFeat.GetFirstSubFeature()

                Do While Not subsubFeat Is Nothing
                    If TestFeatureType(subsubFeat) = True And _
                    (subsubFeat.Visible = 2 Or _
                    subsubFeat.Visible = 3) Then
                        AddFeatureToCollection(subsubFeat, inFeatCol)
                    End If

                    subsubsubfeat = subsubFeat.GetFirstSubFeature()
                    Do While Not subsubsubfeat Is Nothing
                        If TestFeatureType(subsubsubfeat) = True And _
                        (subsubsubfeat.Visible = 2 Or _
                        subsubsubfeat.Visible = 3) Then
                            AddFeatureToCollection(subsubsubfeat, inFeatCol)
                        End If
                        subsubsubfeat = subsubsubfeat.GetNextSubFeature()
                    Loop

                    subsubFeat = subsubFeat.GetNextSubFeature()
                Loop

                subFeat = subFeat.GetNextSubFeature()
            Loop

            swFeat = swFeat.GetNextFeature()
        Loop

        subFeat = Nothing
        subsubFeat = Nothing
        subsubsubfeat = Nothing
    End Sub

    Sub TraverseComponentFeatures(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ByVal swComp As Component2, ByVal inFeatCol As Collection, ByVal nLevel As Long)
        Dim swFeat As Feature

        swFeat = swComp.FirstFeature()
        TraverseFeatureFeatures(swApp, swModel, swFeat, inFeatCol, nLevel)

        swFeat = Nothing
    End Sub

    ''' <summary>
    ''' Depth-first and recursive. The recursion goes into every child, including ones whose tag was
    ''' already seen, so nested components of a repeated subassembly are still reached.
    ''' </summary>
    Sub TraverseComponent(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ByVal swComp As Component2, ByVal nLevel As Long)
        Dim vChildComp As Object
        Dim swChildComp As Component2

        Dim sCompMsg As String
        Dim i As Long
        For i = 0 To (nLevel - 1)
            sCompMsg = sCompMsg & "  "
        Next i

        vChildComp = swComp.GetChildren()

        For i = 0 To UBound(vChildComp)
            swChildComp = vChildComp(i)

            ' Only the first component with a given tag is kept; later instances with the same
            ' file and configuration are skipped.
            If (Not HandleInCollection(mComponentTag(swChildComp), colCompList)) Then
                If (mComponentTag(swChildComp) <> "") Then
                    ' The HandleInCollection check above keeps these keyed Adds from failing on a
                    ' duplicate key.
                    colComponents.Add(swChildComp, mComponentTag(swChildComp))
                    colCompList.Add(mComponentTag(swChildComp), mComponentTag(swChildComp))
                End If
            End If

            Call TraverseComponent(swApp, swModel, swChildComp, nLevel + 1)

            swChildComp = Nothing

        Next i

        swChildComp = Nothing
    End Sub

    Sub TraverseModelFeatures(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ByVal inFeatCol As Collection, ByVal nLevel As Long)
        Dim swFeat As Feature

        swFeat = swModel.FirstFeature()

        TraverseFeatureFeatures(swApp, swModel, swFeat, inFeatCol, nLevel)

        swFeat = Nothing
    End Sub

    Sub BlankFeaturesInCollection(ByVal inCol As Collection, ByVal inDoc As ModelDoc2)
        Dim swFeat As Feature
        ' Exits without selecting anything when there are no features or no document.
        If inCol.Count = 0 Or inDoc Is Nothing Then Exit Sub

        Dim corrIndex As Long
        Dim bPerform As Boolean
        corrIndex = 0
        bPerform = False
        ' Selects in batches of 25: the first feature of a batch replaces the selection (Append is
        ' False) and later ones append. Example: with 60 features, hiding runs after features 25
        ' and 50, and the calls after the loop handle 51 to 60.
        For Each swFeat In inCol
            corrIndex = corrIndex + 1
            swFeat.Select2(bPerform, 0)
            bPerform = True
            If corrIndex / 25 = Int(corrIndex / 25) Then
                inDoc.BlankRefGeom()
                inDoc.BlankSketch()
                bPerform = False
            End If
        Next

        inDoc.BlankRefGeom()
        inDoc.BlankSketch()

        ' Selects only the first feature on its own and then deselects it, which leaves nothing
        ' selected.
        For Each swFeat In inCol

            swFeat.Select2(False, 0)
            swFeat.DeSelect()
            Exit For
        Next

    End Sub

    ''' <summary>
    ''' Must be called before Execute; every SolidWorks call goes through this application object.
    ''' </summary>
    Public Sub Load(newSwApp As SldWorks) Implements IMCETool.Load
        swApp = newSwApp
    End Sub

    ''' <summary>
    ''' The chosen configuration is ignored; the tool's behaviour depends only on the selection
    ''' control.
    ''' </summary>
    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
    End Sub

    Public Function GetLocale() Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums
    End Function
End Class
