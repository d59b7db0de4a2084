' Provides stateless helpers over the SolidWorks API that a tool calls to work on the active part,
' assembly or drawing. Most helpers follow the same pattern: select entities by name, kind or
' mark, run one SolidWorks command on the current selection, then clear or release. The
' feature-tree searches walk the top-level features with GetNextFeature and recurse into
' sub-features, and several helpers build on each other. The geometry helpers map tessellated face
' corners through a coordinate system's 3x3 matrix and widen a caller-owned bounding box. COM
' wrappers obtained locally are released with ReleaseCom, with a forced garbage collection after
' cut-list scans.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.IO
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib
Imports SybeTia.CLib
Imports SybeTia.CCLib.Interface

Module SWFunctions

  ''' <summary>
  ''' Releases a COM wrapper once (Final: for good). An object that is no COM wrapper holds nothing
  ''' to release.
  ''' </summary>
  Public Sub ReleaseCom(obj As Object)
    If obj IsNot Nothing AndAlso Marshal.IsComObject(obj) Then Marshal.ReleaseComObject(obj)
  End Sub

  Public Sub FinalReleaseCom(obj As Object)
    If obj IsNot Nothing AndAlso Marshal.IsComObject(obj) Then Marshal.FinalReleaseComObject(obj)
  End Sub

  Public Function ModelDoc_getDoc(sldApp As SldWorks, ToolInstance As IMCETool) As ModelDoc2
    ' Delegates to the array overload with the document types the tool declares it can run in.
    Return ModelDoc_getDoc(sldApp, ToolInstance.ToolData.AvailabledInDocuments)
  End Function

  ''' <summary>
  ''' Every call to the single-type overload reads the same active document, so the result is the
  ''' active document when its type appears anywhere in DocTypes, and Nothing otherwise. Order only
  ''' decides which entry matches first.
  ''' </summary>
  Public Function ModelDoc_getDoc(sldApp As SldWorks, DocTypes As swDocumentTypes_e()) As ModelDoc2

    Dim mffModelDoc As ModelDoc2 = Nothing

    For Each DcType In DocTypes
      mffModelDoc = ModelDoc_getDoc(sldApp, DcType)
      If mffModelDoc IsNot Nothing Then Exit For
    Next

    Return mffModelDoc

  End Function

  ''' <summary>
  ''' Appends every display dimension's annotation in the view to one selection, then asks the model
  ''' extension to align the whole selection with SpaceValue as spacing. Any exception, including
  ''' UBound failing when the view gives back no array, lands in the empty Catch, so nothing is
  ''' aligned and no error reaches the caller.
  ''' </summary>
  Public Sub DrawingDoc_AutoArrangeDimensions(ByRef swView As View,
                                              ByRef swModel As ModelDoc2,
                                              Optional SpaceValue As Double = 0.02)

    ' Esempio
    Dim swExtn As ModelDocExtension = swModel.Extension
    Dim swDraw As DrawingDoc = swModel
    Dim vDispDimArr As Object
    Dim swAnno As Annotation
    Dim swDispDim As DisplayDimension

    Dim swSelMgr As SelectionMgr = swModel.SelectionManager
    Dim swSelData As SelectData = swSelMgr.CreateSelectData()

    ' The same SelectData is reused for every Select3 call, and the True argument appends, so all
    ' dimensions end up selected together before the alignment call.
    vDispDimArr = swView.GetDisplayDimensions()

    Try

      For ii As Long = 0 To UBound(vDispDimArr)
        swDispDim = CType(vDispDimArr(ii), DisplayDimension)
        If swDispDim IsNot Nothing Then
          swAnno = swDispDim.GetAnnotation
          If swAnno IsNot Nothing Then swAnno.Select3(True, swSelData) 'Select all the view dimensions.
          ' Each dimension and annotation wrapper is released as soon as it is selected, so the
          ' loop does not keep one wrapper per dimension alive.
          SWFunctions.ReleaseCom(swDispDim)
          swDispDim = Nothing
          If swAnno IsNot Nothing Then
            SWFunctions.ReleaseCom(swAnno)
            swAnno = Nothing
          End If
        End If
      Next ii

      swExtn.AlignDimensions(0, SpaceValue)

    Catch ex As Exception

    Finally
      ' The Finally block releases the selection data, selection manager and extension whether or
      ' not the alignment succeeded.
      If swSelData IsNot Nothing Then
        SWFunctions.ReleaseCom(swSelData)
        swSelData = Nothing
      End If
      If swSelMgr IsNot Nothing Then
        SWFunctions.ReleaseCom(swSelMgr)
        swSelMgr = Nothing
      End If
      If swExtn IsNot Nothing Then
        SWFunctions.ReleaseCom(swExtn)
        swExtn = Nothing
      End If
    End Try


  End Sub

  Public Function ModelDoc_getDoc(sldApp As SldWorks, DocType As swDocumentTypes_e) As ModelDoc2

    Dim mfModelDoc As ModelDoc2 = Nothing

    If sldApp Is Nothing Then Return Nothing

    Dim ModelDoc As ModelDoc2 = sldApp.ActiveDoc

    If ModelDoc Is Nothing Then Return Nothing

    ' GetType here is the ModelDoc2 method that returns the document type, not Object.GetType,
    ' which is why it can be compared with the swDocumentTypes_e value.
    If ModelDoc.GetType <> DocType Then Return Nothing

    Return ModelDoc

  End Function

  Public Function ModelDoc_InsertWeldmentFeature(ByRef swModel As ModelDoc2) As SolidWorks.Interop.sldworks.Feature

    Try
      ' Any exception from the feature manager is turned into Nothing, so callers see failure only
      ' as a missing feature.
      Return swModel.FeatureManager.InsertWeldmentFeature()
    Catch ex As Exception
      Return Nothing
    End Try


  End Function

  ''' <summary>
  ''' Returns True only when InsertWeldmentFeature returned an actual feature.
  ''' </summary>
  Public Function ModelDoc_InsertWeldmentFeatureStatus(ByRef swModel As ModelDoc2) As Boolean

    Try
      If ModelDoc_InsertWeldmentFeature(swModel) Is Nothing Then Return False
    Catch ex As Exception
      Return False
    End Try

    Return True

  End Function

  ''' <summary>
  ''' Finds the first top-level feature whose type name is SolidBodyFolder, and asks it to rebuild
  ''' its cut list only when automatic cut-list updating is switched off. When the folder has
  ''' automatic updating, nothing is done. If the folder feature yields no BodyFolder, the method
  ''' leaves without releasing anything.
  ''' </summary>
  Public Sub PartDoc_UpdateCutlistFolders(ByRef swModel As ModelDoc2)

    Dim ff As Feature = swModel.FirstFeature()

    Dim partBody As SolidWorks.Interop.sldworks.BodyFolder

    Do While (ff IsNot Nothing)
      If ff.GetTypeName2() = "SolidBodyFolder" Then
        partBody = ff.GetSpecificFeature2
        If partBody Is Nothing Then Exit Sub
        Dim tObj As Boolean
        If partBody.GetAutomaticCutList = False Then
          tObj = partBody.UpdateCutList()
        Else
          tObj = True
        End If
        ' Only the first SolidBodyFolder is handled. After Exit Do, ff still points at that
        ' folder, and the release below frees it. If no folder is found, ff is Nothing.
        Exit Do
      End If
      ff = CType(ff.GetNextFeature, Feature)
    Loop

    If ff IsNot Nothing Then
      SWFunctions.ReleaseCom(ff)
      ff = Nothing
    End If

    If partBody IsNot Nothing Then
      SWFunctions.ReleaseCom(partBody)
      partBody = Nothing
    End If

  End Sub

  ''' <summary>
  ''' This function returns the lists of bodyFolders
  ''' associated with the cutlist body items.
  ''' </summary>
  ''' <param name="swModel">Solidworks 3d Model Document</param>
  ''' <param name="ForceUpdateCutlist">Request a forced update Cutlist first</param>
  ''' <returns></returns>
  Public Function PartDoc_GetCutlistBodyFeatures(ByRef swModel As ModelDoc2,
                                                 Optional IgnoreSuppressed As Boolean = False,
                                                 Optional ForceUpdateCutlist As Boolean = False) As List(Of Feature)

    ' Always returns a list, empty when there are no cut-list items, so callers never have to test
    ' for Nothing.
    Dim res As New List(Of Feature)

    If ForceUpdateCutlist Then PartDoc_UpdateCutlistFolders(swModel)

    Dim bodyFolder As BodyFolder
    Dim cutitem As Feature = Nothing
    Dim cutlistitems As Object = Nothing

    ' For SolidWorks major versions up to 31, cut-list folders are collected by walking the
    ' feature tree. Newer versions ask the active configuration directly. Both branches yield an
    ' enumerable of features for the loop below.
    If MCContext.APPINSTANCE.SWVersion.Major <= 31 Then
      cutlistitems = GetPre2024CutlistItems(swModel)
    Else
      cutlistitems = swModel.ConfigurationManager.ActiveConfiguration.GetCutListItems()
    End If

    If cutlistitems Is Nothing Then Return res

    For Each itm In cutlistitems
      cutitem = itm
      ' The three filters apply only when IgnoreSuppressed is set. They skip suppressed folders,
      ' folders excluded from the cut list, and folders whose Visible value is 1.
      If IgnoreSuppressed AndAlso cutitem.IsSuppressed Then Continue For
      If IgnoreSuppressed AndAlso cutitem.ExcludeFromCutList Then Continue For
      If IgnoreSuppressed AndAlso cutitem.Visible = 1 Then Continue For
      bodyFolder = cutitem.GetSpecificFeature2()

      If bodyFolder Is Nothing Then Continue For
      ' These two checks apply whatever IgnoreSuppressed is: a folder with cut-list type 0 or with
      ' no bodies is never returned.
      If bodyFolder.GetCutListType = 0 Then Continue For
      If bodyFolder.GetBodyCount = 0 Then Continue For

      res.Add(cutitem)

    Next

    ' Forces collection and finalization so that the BodyFolder wrappers created in the loop,
    ' which are not released explicitly, let go of their COM references before returning.
    GC.Collect()
    GC.WaitForPendingFinalizers()

    Return res

  End Function

  ''' <summary>
  ''' Only top-level features are scanned, so cut-list folders nested below another feature are
  ''' found only if the API lists them at top level. The result is an array, empty when none match,
  ''' so the caller's For Each treats it like the array from GetCutListItems.
  ''' </summary>
  Public Function GetPre2024CutlistItems(ByRef swModel As ModelDoc2) As Object

    Dim ff As Feature = swModel.FirstFeature()
    Dim ll As New List(Of Object)

    Do While (ff IsNot Nothing)
      If ff.GetTypeName2() = "CutListFolder" Then
        ll.Add(ff)
      End If
      ff = CType(ff.GetNextFeature, Feature)
    Loop

    Return ll.ToArray
  End Function

  ''' <summary>
  ''' Depth-first search of the sub-feature tree. Each child is tested before its own children, and
  ''' the first exact name match that does not contain IgnoreStr is returned. An empty IgnoreStr
  ''' disables that exclusion.
  ''' </summary>
  Public Function GetChildFeatureByName(ff As Feature, SearchName As String, Optional IgnoreStr As String = "") As Feature

    Dim ss = ff.GetFirstSubFeature()

    Do Until ss Is Nothing

      If (ss.Name = SearchName And (IgnoreStr = "" Or Not ss.Name.Contains(IgnoreStr))) Then Return ss
      Dim sss = GetChildFeatureByName(ss, SearchName, IgnoreStr)
      If sss IsNot Nothing Then Return sss
      ss = ss.GetNextSubFeature

    Loop

    Return Nothing

  End Function

  ''' <summary>
  ''' Adds every matching sub-feature to list. A matching child is not searched further, so its own
  ''' descendants are never added. A non-matching child is searched recursively.
  ''' </summary>
  Public Sub GetChildFeatureByNameList(ByRef list As List(Of Feature), ff As Feature, SearchName As String, Optional IgnoreStr As String = "")

    Dim ss = ff.GetFirstSubFeature()

    Do Until ss Is Nothing

      If (ss.Name = SearchName And (IgnoreStr = "" Or Not ss.Name.Contains(IgnoreStr))) Then
        list.Add(ss)
      Else
        GetChildFeatureByNameList(list, ss, SearchName, IgnoreStr)
      End If

      ss = ss.GetNextSubFeature

    Loop

  End Sub

  ''' <summary>
  ''' Scans top-level features from FirstFeature, or from the model's first feature when none is
  ''' given. Matching top-level features are added. The sub-features of non-matching ones are
  ''' searched with exact names only, because LeftStr is not passed down. Results are appended to
  ''' the caller's list, which is not cleared.
  ''' </summary>
  Public Sub ModelDoc_GetFeatureByNameList(ByRef list As List(Of Feature), swModel As ModelDoc2, SearchName As String, Optional LeftStr As Boolean = False, Optional FirstFeature As Feature = Nothing, Optional IgnoreStr As String = "")

    If swModel Is Nothing Then Exit Sub

    Dim swFeatmgr As FeatureManager = swModel.FeatureManager
    Dim swFeat As Feature

    If FirstFeature Is Nothing Then
      swFeat = swModel.FirstFeature
    Else
      swFeat = FirstFeature
    End If

    Do Until swFeat Is Nothing

      ' And binds tighter than Or, so a feature matches when its name equals SearchName, or when
      ' LeftStr is set and the name is longer and starts with SearchName. For example, with
      ' SearchName "Sketch" and LeftStr True, "Sketch12" matches but "Sketc" does not. Either way,
      ' a name containing a non-empty IgnoreStr is rejected.
      If (swFeat.Name = SearchName Or (LeftStr AndAlso swFeat.Name.Length > SearchName.Length) And Left(swFeat.Name, SearchName.Length) = SearchName) And (IgnoreStr = "" Or Not swFeat.Name.Contains(IgnoreStr)) Then
        list.Add(swFeat)
      Else
        GetChildFeatureByNameList(list, swFeat, SearchName, IgnoreStr)
      End If

      swFeat = swFeat.GetNextFeature

    Loop

  End Sub

  ''' <summary>
  ''' Returns the first match found by visiting each top-level feature and then its whole
  ''' sub-feature tree before moving to the next top-level feature. The name test is the same as in
  ''' ModelDoc_GetFeatureByNameList, and sub-features again match only by exact name.
  ''' </summary>
  Public Function ModelDoc_GetFeatureByName(swModel As ModelDoc2, SearchName As String, Optional LeftStr As Boolean = False, Optional FirstFeature As Feature = Nothing, Optional IgnoreStr As String = "") As Feature

    If swModel Is Nothing Then Return Nothing

    Dim swFeatmgr As FeatureManager = swModel.FeatureManager
    Dim swFeat As Feature
    Dim swret As Feature

    If FirstFeature Is Nothing Then
      swFeat = swModel.FirstFeature
    Else
      swFeat = FirstFeature
    End If

    Dim found As Boolean = False

    Do Until swFeat Is Nothing

      If (swFeat.Name = SearchName Or (LeftStr AndAlso swFeat.Name.Length > SearchName.Length) And Left(swFeat.Name, SearchName.Length) = SearchName) And (IgnoreStr = "" Or Not swFeat.Name.Contains(IgnoreStr)) Then
        swret = swFeat
        found = True
        Exit Do
      End If

      Dim swSubFeat As Feature = GetChildFeatureByName(swFeat, SearchName, IgnoreStr)
      If swSubFeat IsNot Nothing Then
        swret = swSubFeat
        found = True
        Exit Do
      End If

      swFeat = swFeat.GetNextFeature

    Loop

    If found Then Return swret Else Return Nothing

  End Function

  Public Function ModelDoc_AddConfiguration(Doc As ModelDoc2, ConfigName As String) As Boolean

    ' ConfigName is passed for both of the first two arguments. A Nothing result means SolidWorks
    ' refused the configuration.
    Dim Config As Configuration = Doc.AddConfiguration3(ConfigName, ConfigName, "", 0)

    If Config Is Nothing Then
      Return False
    Else
      ' Features added later will be suppressed in this new configuration.
      Config.SuppressNewFeatures = True
      Return True
    End If

  End Function

  ''' <summary>
  ''' The selection replaces any previous one because the append flag is False. The result is True
  ''' whether or not the select or the delete succeeded, so callers cannot detect a missing
  ''' component from it.
  ''' </summary>
  Public Function ModelDoc_DeleteComponent(Doc As ModelDoc2, Name As String, Kind As String) As Boolean

    Doc.Extension.SelectByID2(Name, Kind, 0, 0, 0, False, 0, Nothing, 0)

    Doc.EditDelete()

    Doc.ClearSelection2(True)

    Return True

  End Function

  Public Function ModelDoc_DeleteFeature(Doc As ModelDoc2, Feat As Feature) As Boolean

    ' The selection is cleared first so that only Feat is deleted, even though Select2 appends.
    ' Like the other delete helper, this one always reports True.
    Doc.ClearSelection2(True)

    Feat.Select2(True, 0)

    Doc.DeleteSelection(False)

    Return True

  End Function

  ''' <summary>
  ''' Moves the feature into the feature-tree folder. With no folder the feature stays where it
  ''' is and False is returned.
  ''' </summary>
  Public Function ModelDoc_AddFeatureToFolder(Doc As ModelDoc2, Feat As Feature, Folder As Feature) As Boolean

    If Doc Is Nothing OrElse Feat Is Nothing OrElse Folder Is Nothing Then Return False

    Return Doc.Extension.ReorderFeature(Feat.Name, Folder.Name, swMoveLocation_e.swMoveToFolder)

  End Function

  ''' <summary>
  ''' Uses the same select, act and clear sequence as ModelDoc_DeleteComponent, and likewise returns
  ''' True unconditionally.
  ''' </summary>
  Public Function ModelDoc_SuppressComponent(Doc As ModelDoc2, Name As String, Kind As String) As Boolean

    Doc.Extension.SelectByID2(Name, Kind, 0, 0, 0, False, 0, Nothing, 0)

    Doc.EditSuppress2()
    Doc.ClearSelection2(True)

    Return True

  End Function

  Public Function ModelDoc_GetDocNameWithoutExt(Doc As ModelDoc2) As String

    Dim sFilePath = Doc.GetPathName()
    Dim fi As New FileInfo(sFilePath)
    ' Strips only the final extension from the full path, keeping the folders. For example,
    ' "parts\bracket.sldprt" becomes "parts\bracket".
    Return sFilePath.Substring(0, sFilePath.Length - fi.Extension.Length)

  End Function

  Public Function ModelDoc_GetDocFolderPath(Doc As ModelDoc2) As String

    ' The trailing backslash lets callers append a file name directly.
    Return Path.GetDirectoryName(Doc.GetPathName()) & "\"

  End Function

  ''' <summary>
  ''' Function that fills a List with the features childs Ordered by
  ''' creation time.
  ''' </summary>
  ''' <param name="ParentFeature"></param>
  ''' <param name="Res"></param>
  Public Sub FillChildFeatures(ParentFeature As Feature, Res As List(Of Feature))

    Dim Feat As Feature = ParentFeature.GetFirstSubFeature
    Do Until Feat Is Nothing
      FillChildFeatures(Feat, Res)
      Res.Add(Feat)
      Feat = CType(Feat.GetNextSubFeature, Feature)
    Loop

  End Sub

  ''' <summary>
  ''' Function that gets a list of features childs Ordered by creation time
  ''' </summary>
  ''' <param name="ParentFeature"></param>
  Public Function GetChildFeatures(ParentFeature As Feature) As List(Of Feature)

    Dim Res As New List(Of Feature)

    ' A missing parent gives Nothing rather than an empty list, so callers must check for both.
    If ParentFeature Is Nothing Then Return Nothing

    FillChildFeatures(ParentFeature, Res)
    Return Res

  End Function

  Public Function getDrawingView(Doc As DrawingDoc) As View

    Dim swView As View

    ' Prefers the active view. Otherwise it skips the first view returned by the document and
    ' takes the one after it.
    swView = Doc.ActiveDrawingView

    If swView Is Nothing Then
      swView = Doc.GetFirstView()
      swView = swView.GetNextView()       'First view = sheet view
    End If

    Return swView

  End Function

  Public Function SortBOMTable(swSpecTable As IBomTableAnnotation, colindex As Integer) As Boolean

    Dim mySortData As BomTableSortData = swSpecTable.GetBomTableSortData

    ' Slot 0 of the sort data is set to the given column with descending order, and existing item
    ' numbers may be renumbered by the sort. The method reports True without checking the Sort
    ' result.
    mySortData.ColumnIndex(0) = colindex
    mySortData.Ascending(0) = False

    Dim aGrouping(2) As Integer
    aGrouping(0) = 0
    aGrouping(1) = 2
    aGrouping(2) = 3

    mySortData.ItemGroups = aGrouping
    mySortData.DoNotChangeItemNumber = False

    swSpecTable.Sort(mySortData)

    Return True

  End Function

  ''' <summary>
  ''' Feeds every face's tessellation triangles into BoxL. BoxL's extremes are only widened, never
  ''' reset, so the caller must seed SW_XMin..SW_ZMax before the first call.
  ''' </summary>
  Public Sub ProcessBodies(vBodies As List(Of Body2), ByRef BoxL As BoxProperties)

    Dim vFaces As Face2, vBody As Body2

    For Each vBody In vBodies
      vFaces = vBody.GetFirstFace
      Do While Not vFaces Is Nothing
        If vFaces.GetTessTriangleCount > 0 Then
          ProcessTessTriangles(vFaces.GetTessTriangles(True), BoxL)
        End If
        vFaces = vFaces.GetNextFace
      Loop
    Next

  End Sub

  Public Sub ProcessTessTriangles(vTessTriangles As Object, ByRef BoxL As BoxProperties)

    ' The array holds 9 values per triangle: three corners of x, y, z. With 2 triangles, UBound is
    ' 17, so 17/9 - 1 is about 0.89, which the Long loop limit rounds to 1, and jj runs over 0 and
    ' 1. In general, 9n values give a limit of n - 1.
    For jj As Long = 0 To (UBound(vTessTriangles) / 9) - 1
      Dim CornerA(2) As Double, CornerB(2) As Double, CornerC(2) As Double
      Dim PointA(2) As Double, PointB(2) As Double, PointC(2) As Double

      CornerA(0) = vTessTriangles(9 * jj + 0)
      CornerA(1) = vTessTriangles(9 * jj + 1)
      CornerA(2) = vTessTriangles(9 * jj + 2)
      CornerB(0) = vTessTriangles(9 * jj + 3)
      CornerB(1) = vTessTriangles(9 * jj + 4)
      CornerB(2) = vTessTriangles(9 * jj + 5)
      CornerC(0) = vTessTriangles(9 * jj + 6)
      CornerC(1) = vTessTriangles(9 * jj + 7)
      CornerC(2) = vTessTriangles(9 * jj + 8)

      ' Each corner is expressed in the coordinate system held by BoxL.CSFeatData, or kept
      ' unchanged if that is Nothing, before the extremes are updated.
      ConvertPoint(BoxL.CSFeatData, CornerA(0), CornerA(1), CornerA(2), PointA(0), PointA(1), PointA(2), False)
      ConvertPoint(BoxL.CSFeatData, CornerB(0), CornerB(1), CornerB(2), PointB(0), PointB(1), PointB(2), False)
      ConvertPoint(BoxL.CSFeatData, CornerC(0), CornerC(1), CornerC(2), PointC(0), PointC(1), PointC(2), False)
      BoxL.SW_XMax = GetMax(PointA(0), PointB(0), PointC(0), BoxL.SW_XMax)
      BoxL.SW_XMin = GetMIn(PointA(0), PointB(0), PointC(0), BoxL.SW_XMin)
      BoxL.SW_YMax = GetMax(PointA(1), PointB(1), PointC(1), BoxL.SW_YMax)
      BoxL.SW_YMin = GetMIn(PointA(1), PointB(1), PointC(1), BoxL.SW_YMin)
      BoxL.SW_ZMax = GetMax(PointA(2), PointB(2), PointC(2), BoxL.SW_ZMax)
      BoxL.SW_ZMin = GetMIn(PointA(2), PointB(2), PointC(2), BoxL.SW_ZMin)

    Next

  End Sub

  ''' <summary>
  ''' Folds the three triangle values into the running extreme passed as Val4. For example,
  ''' GetMax(2, 5, 3, 4) returns 5.
  ''' </summary>
  Public Function GetMax(Val1 As Double, Val2 As Double, Val3 As Double, Val4 As Double) As Double

    GetMax = Math.Max(Val1, Val2)
    GetMax = Math.Max(GetMax, Val3)
    GetMax = Math.Max(GetMax, Val4)

  End Function

  Public Function GetMIn(Val1 As Double, Val2 As Double, Val3 As Double, Val4 As Double) As Double

    GetMIn = Math.Min(Val1, Val2)
    GetMIn = Math.Min(GetMIn, Val3)
    GetMIn = Math.Min(GetMIn, Val4)

  End Function

  ''' <summary>
  ''' Returns how many document length units make one meter, so multiplying an API value in meters
  ''' gives display units. For example, 0.25 m times 1000 gives 250 mm. An unlisted unit gives -1,
  ''' and a missing document gives 1, so callers should treat -1 as unsupported.
  ''' </summary>
  Public Function GetConvFactor(Doc As ModelDoc2) As Double

    If Doc IsNot Nothing Then

      Select Case Doc.LengthUnit
        Case swLengthUnit_e.swMM
          Return 1000
        Case swLengthUnit_e.swCM
          Return 100
        Case swLengthUnit_e.swMETER
          Return 1
        Case swLengthUnit_e.swINCHES
          Return 39.37007874015748
        Case swLengthUnit_e.swFEET
          Return 3.280839895013124
        ' Feet-inches uses the inch factor, so such values come out in inches.
        Case swLengthUnit_e.swFEETINCHES
          Return 39.37007874015748
        Case swLengthUnit_e.swANGSTROM
          Return 10000000000.0
        Case swLengthUnit_e.swNANOMETER
          Return 1000000.0
        Case swLengthUnit_e.swMIL 'mils = 0.001 "
          Return 39370.07874015748
        Case swLengthUnit_e.swUIN
          Return 39370078.740157485
        Case Else
          Return -1
      End Select

    End If

    Return 1

  End Function

  Public Function DeleteCustomInformation(ByRef Doc As ModelDoc2, ConfigName As String, CustomProp As String) As Boolean

    Return Doc.DeleteCustomInfo2(ConfigName, CustomProp)

  End Function

  Public Function AddCustomInformation(ByRef Doc As ModelDoc2, ConfigName As String, CustomProp As String, Type As swCustomInfoType_e, Value As String) As Boolean

    ' Add3 with OnlyIfNew leaves an existing property untouched, and Set2 then writes Value either
    ' way. The result is True only when Set2 reports 0.
    Dim Man As CustomPropertyManager = Doc.Extension.CustomPropertyManager(ConfigName)
    Man.Add3(CustomProp, Type, Value, swCustomPropertyAddOption_e.swCustomPropertyOnlyIfNew)

    Return Man.Set2(CustomProp, Value) = 0

  End Function

  Public Function GetCustomInformation(ByRef Doc As ModelDoc2, ConfigName As String, CustomProp As String, Optional Def As String = "") As String

    Dim rval As String, res_str As String, Resolved As Boolean

    Dim Man As CustomPropertyManager = Doc.Extension.CustomPropertyManager(ConfigName)

    Man.Get5(CustomProp, False, rval, res_str, Resolved)

    ' An empty value, whether the property is missing or genuinely blank, is replaced by Def.
    If rval = "" Then rval = Def

    Return rval

  End Function

  Public Function GetCustomInformation(ByRef Config As Configuration, CustomProp As String, Optional Def As String = "") As String

    Dim rval As String, res_str As String, Resolved As Boolean

    Dim Man As CustomPropertyManager = Config.CustomPropertyManager

    ' Same as the document overload, except that it reads through the configuration's own property
    ' manager and passes True as the second Get5 argument.
    Man.Get5(CustomProp, True, rval, res_str, Resolved)

    If rval = "" Then rval = Def

    Return rval

  End Function

  Public Function FormatNumber(num As Double, Optional decimals As Integer = 4) As Double

    ' Rounds by formatting with a fixed number of decimals and parsing back. For example,
    ' 3.14159265 with 4 decimals becomes "3.1416", then 3.1416.
    Return CDbl(num.ToString("F" & decimals))

  End Function

  Public Function GetEdgeLength(ByRef edge As Edge) As Double

    'Gets length of edge
    Dim myCurve As Curve = edge.GetCurve
    Dim Param As CurveParamData = edge.GetCurveParams3

    ' Measures the curve only between the edge's own start and end parameters, not along the whole
    ' underlying curve.
    GetEdgeLength = myCurve.GetLength3(Param.UMinValue, Param.UMaxValue)

  End Function

  ''' <summary>
  ''' Computes a point offset sideways from the middle of an edge, for placing a dimension.
  ''' Evaluate2 at the mid parameter supplies the point in its first three values and the tangent in
  ''' the next three. Both are mapped with the view's model-to-view transform, and the point is then
  ''' moved along tangent × view Z by 20% of the edge length.
  ''' </summary>
  Public Function GetDimensionLocation(ByRef edge As Edge, ByRef view As SolidWorks.Interop.sldworks.View, ByRef swApp As SldWorks)

    Dim myCurveParam As CurveParamData = edge.GetCurveParams3

    Dim myP As Object = edge.Evaluate2((myCurveParam.UMinValue + myCurveParam.UMaxValue) / 2.0, 2)
    Dim midptd(2) As Double
    midptd(0) = CDbl(myP(0))
    midptd(1) = CDbl(myP(1))
    midptd(2) = CDbl(myP(2))

    'Gets tangent vector
    Dim tanvecd(2) As Double
    tanvecd(0) = CDbl(myP(3))
    tanvecd(1) = CDbl(myP(4))
    tanvecd(2) = CDbl(myP(5))

    'Gets length of edge
    Dim length As Double = CType(edge.GetCurve, Curve).GetLength3(myCurveParam.UMinValue, myCurveParam.UMaxValue) * 0.2

    Dim View2ModTran As MathTransform = view.ModelToViewTransform
    Dim swMathUtils As MathUtility = swApp.GetMathUtility

    'Transforms midpoint (model space) to view space
    Dim midpt As MathPoint = CType(swMathUtils.CreatePoint(midptd), MathPoint).MultiplyTransform(View2ModTran)

    Dim tanvec As MathVector = CType(swMathUtils.CreateVector(tanvecd), MathVector).MultiplyTransform(View2ModTran)

    Dim viewZ As MathVector = swMathUtils.CreateVector(New Double() {0, 0, 1})

    Dim CrossVec As MathVector = tanvec.Cross(viewZ)

    ' The returned object is the moved point's coordinate array, not a MathPoint.
    Return MovePoint(midpt, CrossVec, length)

  End Function

  ''' <summary>
  ''' Normalising before scaling makes dist the exact offset whatever the magnitude of dir. For
  ''' example, a direction of (0, 3, 0) with dist 0.1 moves the point by 0.1 along Y.
  ''' </summary>
  Public Function MovePoint(pt As MathPoint, dir As MathVector, dist As Double)

    dir = dir.Normalise
    dir = dir.Scale(dist)
    pt = pt.AddVector(dir)

    Dim loc As Object = pt.ArrayData

    Return loc

  End Function

  ''' <summary>
  ''' Each given entity is appended to the selection with its own mark, and missing ones are
  ''' skipped. InsertCoordinateSystem then builds from whatever is selected. On success, the newly
  ''' added feature is renamed to Name.
  ''' </summary>
  Public Function CreateCoordinateSystem(ByRef swModel As ModelDoc2, Name As String, Origin As SketchPoint, LineX As SketchSegment, LineY As SketchSegment, LineZ As SketchSegment, Optional InvertX As Boolean = False, Optional InvertY As Boolean = False, Optional InvertZ As Boolean = False) As Feature

    ' Clear any previous selections.
    swModel.ClearSelection()

    ' Select the origin.
    If Origin IsNot Nothing Then Origin.Select2(True, 1)
    If LineX IsNot Nothing Then LineX.Select2(True, 2)
    If LineY IsNot Nothing Then LineY.Select2(True, 4)
    If LineZ IsNot Nothing Then LineZ.Select2(True, 8)

    If swModel.InsertCoordinateSystem(InvertX, InvertY, InvertZ) Then
      Dim swFeature As Feature
      swFeature = swModel.Extension.GetLastFeatureAdded()
      swFeature.Name = Name
      Return swFeature
    Else
      Return Nothing
    End If

  End Function

  ''' <summary>
  ''' Standard row-by-column product: ResM.Lij is the sum over k of M1.Lik × M2.Lkj. Multiplying by
  ''' the identity returns the other matrix unchanged.
  ''' </summary>
  Public Function Multiply3x3Matrix(M1 As Matrix3, M2 As Matrix3) As Matrix3

    Dim ResM As New Matrix3

    ResM.L11 = M1.L11 * M2.L11 + M1.L12 * M2.L21 + M1.L13 * M2.L31
    ResM.L12 = M1.L11 * M2.L12 + M1.L12 * M2.L22 + M1.L13 * M2.L32
    ResM.L13 = M1.L11 * M2.L13 + M1.L12 * M2.L23 + M1.L13 * M2.L33
    ResM.L21 = M1.L21 * M2.L11 + M1.L22 * M2.L21 + M1.L23 * M2.L31
    ResM.L22 = M1.L21 * M2.L12 + M1.L22 * M2.L22 + M1.L23 * M2.L32
    ResM.L23 = M1.L21 * M2.L13 + M1.L22 * M2.L23 + M1.L23 * M2.L33
    ResM.L31 = M1.L31 * M2.L11 + M1.L32 * M2.L21 + M1.L33 * M2.L31
    ResM.L32 = M1.L31 * M2.L12 + M1.L32 * M2.L22 + M1.L33 * M2.L32
    ResM.L33 = M1.L31 * M2.L13 + M1.L32 * M2.L23 + M1.L33 * M2.L33

    Return ResM

  End Function

  Public Function Assembly_GetPartList(aDoc As AssemblyDoc) As List(Of Component2)

    Dim res As New List(Of Component2)

    ' The count and the list use the same False flag, so they cover the same set of components.
    If aDoc.GetComponentCount(False) > 0 Then
      For Each tt In aDoc.GetComponents(False)
        res.Add(CType(tt, Component2))
      Next
    End If

    Return res

  End Function

  Public Function Part_CreateDerivedFile(sw As SldWorks, pDoc As PartDoc, ByRef NewFilePAth As String) As Boolean

    Dim myModel1 As ModelDoc2 = pDoc
    myModel1.ClearSelection2(True)

    ' An empty path is replaced by the source path with its last 7 characters removed, which is
    ' the length of ".sldprt", followed by "_Derived.sldprt". Because the parameter is ByRef, the
    ' caller receives the chosen path.
    If NewFilePAth = "" Then
      NewFilePAth = myModel1.GetPathName.Substring(0, myModel1.GetPathName.Length - 7) & "_Derived.sldprt"
    End If

    Dim errors, warnings As Integer

    ' Part derivation of an existing part or assembly, derived part resides in a different file
    Dim swPartDoc As PartDoc = sw.NewDocument(ISIPartDocTemplate, 0, 0, 0)
    If swPartDoc IsNot Nothing Then
      swPartDoc.InsertPart2(myModel1.GetPathName, 33027)

      ' From here on, myModel1 refers to the new derived part, so the Kind property and the save
      ' apply to it, not to the source.
      myModel1 = swPartDoc

      ' Save as new part
      AddCustomInformation(myModel1, "", "Kind", swCustomInfoType_e.swCustomInfoText, "PART")
      Return CType(myModel1.Extension, ModelDocExtension).SaveAs(
        NewFilePAth,
        CType(swSaveAsVersion_e.swSaveAsCurrentVersion, Integer),
        CType(swSaveAsOptions_e.swSaveAsOptions_Silent, Integer),
        Nothing, errors, warnings)
    Else
      Return False
    End If

  End Function

  Public Sub ModelDoc_ShowHideBody(ByRef mdoc As ModelDoc2, featName As String, FeatType As String, Hide As Boolean)

    ' The body is hidden or shown only when selection by name and type succeeded. The selection
    ' replaces any earlier one and is left in place afterwards. The sketch and coordinate-system
    ' helpers below follow the same pattern.
    If mdoc.Extension.SelectByID2(featName, FeatType, 0, 0, 0, False, 0, Nothing, 0) Then
      If Hide Then
        mdoc.FeatureManager.HideBodies()
      Else
        mdoc.FeatureManager.ShowBodies()
      End If
    End If

  End Sub

  Public Sub ModelDoc_ShowHideSketch(ByRef mdoc As ModelDoc2, featName As String, FeatType As String, Hide As Boolean)

    If mdoc.Extension.SelectByID2(featName, FeatType, 0, 0, 0, False, 0, Nothing, 0) Then
      If Hide Then
        mdoc.BlankSketch()
      Else
        mdoc.UnblankSketch()
      End If
    End If

  End Sub

  Public Sub ModelDoc_ShowHideCoordinateSystem(ByRef mdoc As ModelDoc2, featName As String, FeatType As String, Hide As Boolean)

    If mdoc.Extension.SelectByID2(featName, FeatType, 0, 0, 0, False, 0, Nothing, 0) Then
      If Hide Then
        mdoc.BlankRefGeom()
      Else
        mdoc.UnBlankRefGeom()
      End If
    End If

  End Sub

  ''' <summary>
  ''' Maps a point through only the 3x3 part (the first nine values) of the coordinate system's
  ''' transform, without any translation. With Undo, the inverse of that matrix is used instead.
  ''' Multiplying by the identity Res_M3 leaves In_M3 unchanged. With no coordinate system, the
  ''' point is copied as is.
  ''' </summary>
  Public Sub ConvertPoint(CSFeatData As CoordinateSystemFeatureData, X As Double, Y As Double, Z As Double, ByRef OutX As Double, ByRef OutY As Double, ByRef OutZ As Double, Undo As Boolean)

    If CSFeatData IsNot Nothing Then

      Dim csTransform As SolidWorks.Interop.sldworks.MathTransform = CSFeatData.Transform

      Dim Res_M3 As Matrix3 = GetMAtrix3x3(1, 0, 0, 0, 1, 0, 0, 0, 1)
      Dim In_M3 As Matrix3 = GetMAtrix3x3(csTransform.ArrayData(0), csTransform.ArrayData(1), csTransform.ArrayData(2), csTransform.ArrayData(3), csTransform.ArrayData(4), csTransform.ArrayData(5), csTransform.ArrayData(6), csTransform.ArrayData(7), csTransform.ArrayData(8))

      Dim Out_M3 As Matrix3

      If Undo Then

        Dim MB(2, 2), MBI(2, 2) As Double

        MB(0, 0) = csTransform.ArrayData(0)
        MB(0, 1) = csTransform.ArrayData(1)
        MB(0, 2) = csTransform.ArrayData(2)
        MB(1, 0) = csTransform.ArrayData(3)
        MB(1, 1) = csTransform.ArrayData(4)
        MB(1, 2) = csTransform.ArrayData(5)
        MB(2, 0) = csTransform.ArrayData(6)
        MB(2, 1) = csTransform.ArrayData(7)
        MB(2, 2) = csTransform.ArrayData(8)

        MBI = MatLib.Inv(MB)

        Out_M3 = GetMAtrix3x3(MBI(0, 0), MBI(0, 1), MBI(0, 2), MBI(1, 0), MBI(1, 1), MBI(1, 2), MBI(2, 0), MBI(2, 1), MBI(2, 2))

      Else

        Out_M3 = Multiply3x3Matrix(Res_M3, In_M3)

      End If

      ' The output is the matrix times the column vector (X, Y, Z). With the identity matrix, (1,
      ' 2, 3) maps to (1, 2, 3).
      OutX = X * Out_M3.L11 +
             Y * Out_M3.L12 +
             Z * Out_M3.L13
      OutY = X * Out_M3.L21 +
             Y * Out_M3.L22 +
             Z * Out_M3.L23
      OutZ = X * Out_M3.L31 +
             Y * Out_M3.L32 +
             Z * Out_M3.L33

    Else

      OutX = X
      OutY = Y
      OutZ = Z

    End If

  End Sub

  ''' <summary>
  ''' Identical to ConvertPoint, except that the matrix comes from a reference plane's transform
  ''' instead of a coordinate-system feature.
  ''' </summary>
  Public Sub ConvertPointRfP(PlaneFeatData As RefPlane, X As Double, Y As Double, Z As Double, ByRef OutX As Double, ByRef OutY As Double, ByRef OutZ As Double, Undo As Boolean)

    If PlaneFeatData IsNot Nothing Then

      Dim csTransform As SolidWorks.Interop.sldworks.MathTransform = PlaneFeatData.Transform
      Dim Res_M3 As Matrix3 = GetMAtrix3x3(1, 0, 0, 0, 1, 0, 0, 0, 1)
      Dim In_M3 As Matrix3 = GetMAtrix3x3(csTransform.ArrayData(0), csTransform.ArrayData(1), csTransform.ArrayData(2), csTransform.ArrayData(3), csTransform.ArrayData(4), csTransform.ArrayData(5), csTransform.ArrayData(6), csTransform.ArrayData(7), csTransform.ArrayData(8))

      Dim Out_M3 As Matrix3

      If Undo Then

        Dim MB(2, 2), MBI(2, 2) As Double
        MB(0, 0) = csTransform.ArrayData(0)
        MB(0, 1) = csTransform.ArrayData(1)
        MB(0, 2) = csTransform.ArrayData(2)
        MB(1, 0) = csTransform.ArrayData(3)
        MB(1, 1) = csTransform.ArrayData(4)
        MB(1, 2) = csTransform.ArrayData(5)
        MB(2, 0) = csTransform.ArrayData(6)
        MB(2, 1) = csTransform.ArrayData(7)
        MB(2, 2) = csTransform.ArrayData(8)

        MBI = MatLib.Inv(MB)

        Out_M3 = GetMAtrix3x3(MBI(0, 0), MBI(0, 1), MBI(0, 2), MBI(1, 0), MBI(1, 1), MBI(1, 2), MBI(2, 0), MBI(2, 1), MBI(2, 2))

      Else

        Out_M3 = Multiply3x3Matrix(Res_M3, In_M3)

      End If

      OutX = X * Out_M3.L11 +
             Y * Out_M3.L12 +
             Z * Out_M3.L13
      OutY = X * Out_M3.L21 +
             Y * Out_M3.L22 +
             Z * Out_M3.L23
      OutZ = X * Out_M3.L31 +
             Y * Out_M3.L32 +
             Z * Out_M3.L33

    Else

      OutX = X
      OutY = Y
      OutZ = Z

    End If

  End Sub

  ''' <summary>
  ''' This function returns the lists of bodies Associated to the part
  ''' </summary>
  ''' <param name="swModel">Solidworks 3d Model Document</param>
  ''' <returns></returns>
  Public Function PartDoc_GetStandardBodies(ByRef swModel As ModelDoc2) As List(Of Body2)

    Dim res As New List(Of Body2)

    Try

      If swModel Is Nothing Then
        Return res
      End If

      ' A document that is not a part gives an empty list. Any exception while reading bodies is
      ' swallowed, and whatever was gathered so far is returned.
      Dim swPartDoc = TryCast(swModel, PartDoc)

      If swPartDoc Is Nothing Then
        Return res
      End If

      ' All body types are requested, and Nothing entries in the returned array are skipped.
      Dim sketchBodies = swPartDoc.GetBodies2(CType(swBodyType_e.swAllBodies, Integer), True)

      If sketchBodies IsNot Nothing Then
        For Each sketchBody As Body2 In sketchBodies
          If sketchBody IsNot Nothing Then res.Add(sketchBody)
        Next
      End If

    Catch ex As Exception

    End Try

    Return res

  End Function

End Module
