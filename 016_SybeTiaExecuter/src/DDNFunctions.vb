' Numbers the display dimensions of drawing views and clears that numbering again. Each view gets
' a code made of a group number and a running position. The code is kept as JSON in a document
' custom property named after the view. LoadViewObj must run first: it reads or creates these
' codes and returns the views to process. IdentifyDisplayDimensionsStatus then writes
' "group/position" codes into each uncoded dimension's lower text, and for hole callouts into a
' note named after the dimension. The Clear… routines blank those texts, delete the notes and
' remove the properties, either per view or for every property with the automation prefix.
Imports SybeTia.CCLib.Constants
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CLib.Helpers
Imports SybeTia.CLib.Models
Imports Newtonsoft.Json
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Module DDNFunctions
    ''' <summary>
    ''' Prefix for the notes that mirror a hole callout's code; GetHoleCallout_DispDimensioNoteName
    ''' prepends it, and notes are later found only by that exact full name.
    ''' </summary>
    Public Const DISPLAY_DIMENSION_HOLECALLOUT_NOTE_PREFIX As String = "DDN_NOTE_"

    ''' <summary>
    ''' Returns the text after the last "@" of a selection name, e.g. "D1@Drawing View1" gives
    ''' "Drawing View1"; a name without "@" comes back whole because Split then yields a single
    ''' element.
    ''' </summary>
    Function GetViewNameByDisplayDimensionNameForSelection(DispDimension_NameForSelecion As String)
        Dim params = DispDimension_NameForSelecion.Split({"@"}, StringSplitOptions.None)
        If params.Length > 0 Then
            Return params(params.Length - 1)
        Else
            Return DispDimension_NameForSelecion
        End If
    End Function

    ''' <summary>
    ''' Gives back the sheet's views with their codes. A view whose property holds readable JSON
    ''' keeps its stored code. A view whose property is missing or unreadable, and that has
    ''' dimensions, gets a new code. Every kept code is stamped with the current format and written
    ''' back. Views left out by the optional selections are removed only from the returned list.
    ''' </summary>
    Public Function LoadViewObj(ByRef ModelDoc As ModelDoc2, ByRef swSheet As Sheet, ByRef _ConsoleView As MCEProgressConsole, ByVal CurrentRunningCodeFormat As ViewObjectHelper.CodeFormat_e, Optional SelectedDispDimensionsName As List(Of String) = Nothing, Optional SelectedViewsName As List(Of String) = Nothing) As List(Of ViewObjectHelper.ViewObj)
        Dim viewObjList As New List(Of ViewObjectHelper.ViewObj)
        Dim MissingViewObject As New List(Of ViewObjectHelper.ViewObj)
        Dim swViews As Object = Nothing
        swViews = swSheet.GetViews()
        Dim swView As SolidWorks.Interop.sldworks.View
        Dim swCustPropertyMgr As CustomPropertyManager = ModelDoc.Extension.CustomPropertyManager("")
        Dim IsResolved As Boolean = False
        Dim IsParentValueLinkValid As Boolean = False
        ' Names of views the selection leaves out; filled in the first loop and used twice: to
        ' skip generating codes and to filter the result.
        Dim DoesNotHaveViewColumns As New List(Of String)
        For Each swView In swViews
            Dim currentViewName As String = swView.GetName2
            Dim stCurrentOp As SolidWorks.Interop.swconst.swCustomInfoGetResult_e
            Dim viewsDispDimensions_count As Integer = swView.GetDimensionCount4
            ' Filtering runs only when a selection is given. A dimension selection decides for
            ' views that have dimensions. Otherwise a view selection, if given, excludes views
            ' whose name is not in it.
            If Not SelectedViewsName Is Nothing OrElse Not SelectedDispDimensionsName Is Nothing Then
                If Not SelectedDispDimensionsName Is Nothing AndAlso viewsDispDimensions_count > 0 Then
                    Dim DispDimsNames = swView.GetDimensionIds4
                    Dim DoesContainsDispDimensions = False
                    ' One matching dimension id is enough to keep the view.
                    For Each DispDimName In DispDimsNames
                        If SelectedDispDimensionsName.Contains(DispDimName) Then
                            DoesContainsDispDimensions = True
                            Exit For
                        End If
                    Next
                    ' The Any check keeps the list free of repeated names.
                    If Not DoesContainsDispDimensions AndAlso Not DoesNotHaveViewColumns.Any(Function(x) x = currentViewName) Then
                        DoesNotHaveViewColumns.Add(currentViewName)
                    End If
                ElseIf Not SelectedViewsName Is Nothing AndAlso
                    Not SelectedViewsName.Any(Function(x) x = currentViewName) AndAlso
                    Not DoesNotHaveViewColumns.Any(Function(x) x = currentViewName) Then
                    DoesNotHaveViewColumns.Add(currentViewName)
                End If
            End If

            Dim val = ""
            Dim rslt_Str = String.Empty
            ' Priority and position are what GenerateCodesForMissingViewObject sorts new views by.
            Dim viewObj As ViewObjectHelper.ViewObj = New ViewObjectHelper.ViewObj With {
                .ViewName = currentViewName,
                .HasPriority = IsViewTypeOnPriotity(swView.Type),
                .Position = New MCVector(swView.Position(0), swView.Position(1))
            }

            ' Get6 fills rslt_Str with the resolved value of the view's property, which is the
            ' JSON parsed below.
            stCurrentOp = swCustPropertyMgr.Get6(viewObj.CustomPropertyName, False, val, rslt_Str, IsResolved, IsParentValueLinkValid)

            Dim ErrorReadingCode As Boolean = False
            ' A parse failure is recorded instead of thrown, so the view is handled like one with
            ' no property; a Nothing result leaves Code as it was.
            Try
                Dim Code = JsonConvert.DeserializeObject(Of ViewObjectHelper.ViewObjCode)(rslt_Str)
                If Not Code Is Nothing Then
                    viewObj.Code = Code
                End If
            Catch ex As Exception
                ErrorReadingCode = True
            End Try


            ' Views without a usable code get one only if they hold dimensions and are not
            ' excluded; views with no dimensions are dropped. Any other status adds the view to
            ' neither list.
            If stCurrentOp = SolidWorks.Interop.swconst.swCustomInfoGetResult_e.swCustomInfoGetResult_NotPresent OrElse ErrorReadingCode Then
                If viewsDispDimensions_count > 0 Then
                    If DoesNotHaveViewColumns.Any(Function(x) x = viewObj.ViewName) Then
                        Continue For
                    Else
                        MissingViewObject.Add(viewObj)
                    End If
                End If
            ElseIf stCurrentOp = SolidWorks.Interop.swconst.swCustomInfoGetResult_e.swCustomInfoGetResult_ResolvedValue Then
                viewObjList.Add(viewObj)
            End If
        Next
        ' New codes are appended after the stored ones, so their group numbers continue from the
        ' highest stored group.
        GenerateCodesForMissingViewObject(viewObjList, MissingViewObject)

        For Each viewObj In viewObjList
            ' Every code, stored or new, is stamped with this run's format and written back.
            viewObj.Code.LastExecutedCodeFormat = CurrentRunningCodeFormat
            swCustPropertyMgr.Add3(viewObj.CustomPropertyName, SolidWorks.Interop.swconst.swCustomInfoType_e.swCustomInfoText, JsonConvert.SerializeObject(viewObj.Code), SolidWorks.Interop.swconst.swCustomPropertyAddOption_e.swCustomPropertyReplaceValue)
        Next

        ' Excluded views were still written back above, so their stored codes carry this run's
        ' format even though only selected views are returned.
        viewObjList = viewObjList.Where(Function(x) Not DoesNotHaveViewColumns.Contains(x.ViewName)).ToList
        Return viewObjList
    End Function

    ''' <summary>
    ''' Blanks the code of each given dimension and deletes its hole callout note. The drawing is
    ''' redrawn once after the loop; a Nothing argument does nothing at all.
    ''' </summary>
    Public Sub ClearSelectedDispDimensions(ByRef swModel As ModelDoc2, ByRef _ConsoleView As MCEProgressConsole, ByRef SelectedDisplayDimensions As Object)
        If Not SelectedDisplayDimensions Is Nothing Then
            For Each sw_SelectedDispDim As DisplayDimension In SelectedDisplayDimensions
                _ConsoleView.AddMessage(String.Format("Clearing the dimension {0}", sw_SelectedDispDim.GetNameForSelection))
                ClearDisplayDimension(sw_SelectedDispDim, swModel)
            Next
            swModel.GraphicsRedraw2()
        End If
    End Sub

    Private Sub ClearDisplayDimension(ByRef swDimension As DisplayDimension, ByRef swModel As ModelDoc2)
        ' The lower text is where the numbering code is written, so emptying it removes the
        ' visible code.
        swDimension.SetLowerText("")
        RemoveHoleCalloutDimensionNoteIfExisting(swDimension, swModel)
    End Sub

    ''' <summary>
    ''' Clears the codes of every dimension in the given views, or in all views of the sheet when
    ''' none are given. SelectedViews wins when both are passed. It then deletes either each
    ''' processed view's own property or, when forced, every document property with the automation
    ''' prefix.
    ''' </summary>
    Sub ClearViewConfigs(ByRef swModel As ModelDoc2, ByRef _ConsoleView As MCEProgressConsole, Optional ByRef swSheet As Sheet = Nothing, Optional ForceDeletionOfRelatedCustomProperties As Boolean = False, Optional ByRef SelectedViews As Object = Nothing)
        Dim swViews As Object = Nothing

        If SelectedViews Is Nothing AndAlso swSheet Is Nothing Then
            _ConsoleView.AddMessage("no views or sheet to work with (was sent as null)", Drawing.Color.Red)
            Return
        End If

        If SelectedViews Is Nothing Then
            swViews = swSheet.GetViews()
        Else
            swViews = SelectedViews
        End If
        Dim swView As SolidWorks.Interop.sldworks.View
        Dim swCustPropertyMgr As CustomPropertyManager = swModel.Extension.CustomPropertyManager("")
        Dim AllViewCustomPropertiesName As New List(Of String)
        ' One ViewObj is reused only to turn each view name into its CustomPropertyName.
        Dim SampleViewObject As New ViewObjectHelper.ViewObj With {.ViewName = String.Empty}
        For Each swView In swViews
            SampleViewObject.ViewName = swView.GetName2()
            AllViewCustomPropertiesName.Add(SampleViewObject.CustomPropertyName)
            ' The count is used as a Boolean, so any non-zero count triggers clearing.
            If swView.GetDimensionCount Then
                ClearSelectedDispDimensions(swModel, _ConsoleView, swView.GetDisplayDimensions)
            End If
        Next
        _ConsoleView.AddStep()
        If ForceDeletionOfRelatedCustomProperties Then
            ' The forced path also removes prefixed properties of views that are not in swViews.
            DeleteAllCustomPropertiesRelatedToAutomation(_ConsoleView, swCustPropertyMgr)
        Else
            For Each PropertyName In AllViewCustomPropertiesName
                DeleteCutomProperty(PropertyName, _ConsoleView, swCustPropertyMgr)
            Next
        End If
        _ConsoleView.AddStep()
    End Sub

    ''' <summary>
    ''' Deletes every document custom property whose name starts with ViewObj's prefix, whichever
    ''' sheet or view it belonged to.
    ''' </summary>
    Public Sub DeleteAllCustomPropertiesRelatedToAutomation(ByRef _ConsoleView As MCEProgressConsole, ByRef CustPropMgr As CustomPropertyManager)
        Dim names = CustPropMgr.GetNames
        For Each PropertyName As String In names
            If PropertyName.StartsWith(ViewObjectHelper.ViewObj.CUSTOM_PROPERTY_PREFIX_NAME) Then
                DeleteCutomProperty(PropertyName, _ConsoleView, CustPropMgr)
            End If
        Next
    End Sub
    Public Sub DeleteCutomProperty(PropertyName As String, ByRef _ConsoleView As MCEProgressConsole, ByRef CustPropMgr As CustomPropertyManager)
        ' A result of 0 is the success status; only then is a message logged, so names that are
        ' absent pass silently.
        Dim rslt = CustPropMgr.Delete2(PropertyName)
        If rslt = 0 Then
            Dim replacers As New Dictionary(Of String, String) From {{"CPNAME", PropertyName}}
            _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.CUSTOM_PROPERTY_CPNAME_WAS_DELETED_MESSAGE, replacers))
        End If
    End Sub

    ''' <summary>
    ''' Gives each view without a code a new group, counting on from the highest stored group.
    ''' Priority views come first, then the rest. Within each set, rows are ordered by Y descending
    ''' and views in a row by X ascending. Example: stored maximum 3, priority views A(0.1,0.2) and
    ''' B(0.3,0.2), other view C(0.1,0.4) get groups 4, 5 and 6.
    ''' </summary>
    Public Sub GenerateCodesForMissingViewObject(ByRef viewObjList As List(Of ViewObjectHelper.ViewObj), MissingViewObject As List(Of ViewObjectHelper.ViewObj))
        Dim LastGroupNum = 0
        If Not viewObjList.Count = 0 Then
            ' With no stored views the count starts at 0, so the first new group is 1.
            LastGroupNum = viewObjList.Select(Function(x) x.Code.Group).Max
        End If


        Dim SortedByPriority = MissingViewObject.Where(Function(o) o.HasPriority).ToList
        Dim SortedNoPriority = MissingViewObject.Where(Function(o) Not o.HasPriority).ToList

        ' Rows are formed by exact Y equality, so two views share a row only when their Y values
        ' are identical.
        Dim Group1 = SortedByPriority.GroupBy(Function(o) o.Position.Y).OrderByDescending(Function(g) g.Key).SelectMany(Function(g) g.OrderBy(Function(o) o.Position.X)).ToList()
        Dim Group2 = SortedNoPriority.GroupBy(Function(o) o.Position.Y).OrderByDescending(Function(g) g.Key).SelectMany(Function(g) g.OrderBy(Function(o) o.Position.X)).ToList()

        ' This reassigns only the local parameter; the caller's MissingViewObject list keeps its
        ' own order.
        MissingViewObject = Group1.Concat(Group2).ToList()


        For i = 0 To MissingViewObject.Count - 1
            LastGroupNum += 1
            Dim o = MissingViewObject(i)
            ' Position 0 means no dimension is numbered yet; IdentifyDisplayDimensionsStatus adds
            ' 1 before each use, so the first dimension gets position 1.
            o.Code = New ViewObjectHelper.ViewObjCode(LastGroupNum, 0)
            viewObjList.Add(o)
        Next
    End Sub

    ''' <summary>
    ''' Resets the console, then clears the current sheet's views and deletes only those views' own
    ''' properties.
    ''' </summary>
    Sub ClearCurrentSheetConfig(swModel As ModelDoc2, _ConsoleView As MCEProgressConsole)
        Dim swDrawingDoc As DrawingDoc = CType(swModel, DrawingDoc)
        _ConsoleView.Reset()
        If Not swDrawingDoc Is Nothing Then
            Dim swSheet As Sheet = swDrawingDoc.GetCurrentSheet()
            If Not swModel Is Nothing AndAlso Not swSheet Is Nothing Then
                ClearViewConfigs(swModel, _ConsoleView, swSheet)
                swModel.GraphicsRedraw2()
            Else
                _ConsoleView.AddMessage("Current Sheet is null", Drawing.Color.Red)
            End If
        Else
            _ConsoleView.AddMessage("Drawing Doc is null", Drawing.Color.Red)
        End If
    End Sub
    ''' <summary>
    ''' Activates each sheet in turn and clears it with forced deletion, then returns to the sheet
    ''' that was current. Properties are document-wide, so the first pass already removes all
    ''' prefixed properties; later passes still clear dimension texts and notes.
    ''' </summary>
    Sub ClearAllSheets(swModel As ModelDoc2, _ConsoleView As MCEProgressConsole)
        Dim swDrawingDoc As DrawingDoc = CType(swModel, DrawingDoc)
        If Not swDrawingDoc Is Nothing Then
            Dim swCurrentSheet As Sheet = swDrawingDoc.GetCurrentSheet()
            Dim currentSheetName = swCurrentSheet.GetName
            Dim SheetNames = swDrawingDoc.GetSheetNames
            Dim currentSheet As String = String.Empty
            For Each currentSheet In SheetNames
                If swDrawingDoc.ActivateSheet(currentSheet) Then
                    Dim swSheet As Sheet = swDrawingDoc.GetCurrentSheet()
                    If Not swModel Is Nothing AndAlso Not swSheet Is Nothing Then
                        ClearViewConfigs(swModel, _ConsoleView, swSheet, True)
                    Else
                        _ConsoleView.AddMessage("Current Sheet is null", Drawing.Color.Red)
                    End If
                Else
                    _ConsoleView.AddMessage(String.Format("Failed to activate sheet: {0}", currentSheet), Drawing.Color.Red)
                End If
            Next
            ' Restores the sheet the user started on, since the loop leaves the last sheet active.
            swDrawingDoc.ActivateSheet(currentSheetName)
            swModel.GraphicsRedraw2()
        Else
            _ConsoleView.AddMessage("Drawing Doc is null", Drawing.Color.Red)
        End If
    End Sub
    ''' <summary>
    ''' For each view object, finds the drawing view by selecting it, then collects dimensions whose
    ''' lower text does not parse as a code and orders their positions by Direction. It numbers them
    ''' from viewObj.Code.Position onward and saves the advanced code back to the view's property.
    ''' The view objects must already carry codes, as LoadViewObj provides.
    ''' </summary>
    Public Sub IdentifyDisplayDimensionsStatus(ByRef ViewObjs As List(Of ViewObjectHelper.ViewObj),
                                        ByRef swModel As ModelDoc2,
                                        ByRef _ConsoleView As MCEProgressConsole,
                                        Direction As ViewObjectHelper.Direction_e,
                                        CodeFormat As ViewObjectHelper.CodeFormat_e,
                                        Optional SelectedDisplayDimensionsNames As List(Of String) = Nothing)


        Dim swSelectionMgr As SelectionMgr = swModel.SelectionManager
        swModel.ClearSelection2(True)
        For Each viewObj As ViewObjectHelper.ViewObj In ViewObjs
            ' Append False replaces the selection, so item 1 of the selection manager is the view
            ' just selected.
            swModel.Extension.SelectByID2(
                    viewObj.ViewName,
                    SWStringConstants.Labels.DrawingView,
                   viewObj.Position.X,
                   viewObj.Position.Y, 0, False, 0, Nothing, 1)
            Dim swView As SolidWorks.Interop.sldworks.View = swSelectionMgr.GetSelectedObject6(1, -1)
            If swView Is Nothing Then
                _ConsoleView.AddMessage(String.Format("View {0} not found in the drawing.", viewObj.ViewName))
                Continue For
            Else
                If swView.GetDisplayDimensionCount = 0 Then
                    Dim replacers As New Dictionary(Of String, String) From {
                        {"VIEW_NAME", viewObj.ViewName}
                    }

                    _ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.NO_DISPLAY_DIMENSIONS_FOUND_IN_THE_VIEW_MESSAGE, replacers), Drawing.Color.LightGray)
                    Continue For
                Else
                    Dim DispDimensions As Object = swView.GetDisplayDimensions()
                    Dim DispDimensionPositions As New Dictionary(Of String, MCVector)
                    For Each swDisplayDimension As DisplayDimension In DispDimensions
                        ' A Nothing name list means every dimension of the view is a candidate.
                        If SelectedDisplayDimensionsNames Is Nothing OrElse SelectedDisplayDimensionsNames.Contains(swDisplayDimension.GetNameForSelection) Then
                            Dim MCVecOffset(1) As Double
                            Dim VCode As ViewObjectHelper.ViewObjCode = Nothing
                            Try
                                Dim DispDimText = swDisplayDimension.GetLowerText
                                ' A dimension whose text already parses keeps its code; for a hole
                                ' callout its note is only refreshed, not created, because
                                ' insertNewNoteIfNeeded stays False. A parse exception counts as
                                ' no code.
                                VCode = ViewObjectHelper.ViewObjCode.ParseFormatted(DispDimText)
                                If swDisplayDimension.IsHoleCallout Then
                                    SetHoleCalloutDimensionNote(swDisplayDimension, swModel, DispDimText, viewObj.ViewName)
                                End If
                            Catch ex As Exception
                                VCode = Nothing
                            End Try
                            If VCode Is Nothing Then
                                ' Only X and Y of the annotation position are kept, keyed by the
                                ' dimension's selection name, which is used to reselect it below.
                                MCVecOffset = CType(CType(swDisplayDimension.GetAnnotation, IAnnotation).GetPosition, Double())
                                Dim MCVec = New MCVector(MCVecOffset(0), MCVecOffset(1))
                                DispDimensionPositions.Add(swDisplayDimension.GetNameForSelection, MCVec)
                            End If
                        End If
                    Next

                    Dim sortedList As List(Of MCVector)
                    With DispDimensionPositions
                        sortedList = .Values.ToList
                    End With

                    ' Vectors is ByRef, so the reordered list the helper returns replaces
                    ' sortedList.
                    OrderVectorsAccordingToSettings(viewObj, sortedList, Direction)
                    For Each DisplayDimensionVector As MCVector In sortedList
                        swModel.ClearSelection2(True)
                        ' Sorting kept only positions, so each name is recovered by matching its
                        ' position value.
                        Dim DispDimName = DispDimensionPositions.FirstOrDefault(Function(x) x.Value.Equals(DisplayDimensionVector)).Key
                        If String.IsNullOrEmpty(DispDimName) Then
                            _ConsoleView.AddMessage(String.Format("Dimension with position {0} not found in the view {1}.", DisplayDimensionVector, viewObj.ViewName))
                        ElseIf swModel.Extension.SelectByID2(
                                    DispDimName,
                                      SWStringConstants.Labels.DisplayDimension,
                                      DisplayDimensionVector.X,
                                      DisplayDimensionVector.Y, 0, False, 0, Nothing, 1) Then
                            Dim swDispDim As DisplayDimension = swSelectionMgr.GetSelectedObject6(1, 0)
                            If swDispDim Is Nothing Then
                                _ConsoleView.AddMessage(String.Format("Display dimension {0} not found in the view {1}.", DispDimName, viewObj.ViewName))
                                Continue For
                            End If

                            ' Example: group 4 with stored position 2 gives this dimension code
                            ' (4, 3) formatted by CodeFormat; the counter is raised to 3 only
                            ' after the text is written.
                            Dim code As String = New ViewObjectHelper.ViewObjCode(viewObj.Code.Group, viewObj.Code.Position + 1).ToFormatted(CodeFormat)

                            swDispDim.SetLowerText(code)
                            If swDispDim.IsHoleCallout Then
                                ' Passing True creates the note when none with the derived name
                                ' exists yet.
                                SetHoleCalloutDimensionNote(swDispDim, swModel, code, viewObj.ViewName, True)
                            End If
                            viewObj.Code.Position += 1
                        End If
                    Next

                    swModel.ClearSelection2(True)
                    ' Saves the advanced position so a later run continues after the last assigned
                    ' number; the property is written even when no dimension was numbered.
                    CType(swModel.Extension.CustomPropertyManager(""), CustomPropertyManager).Add3(viewObj.CustomPropertyName, SolidWorks.Interop.swconst.swCustomInfoType_e.swCustomInfoText, JsonConvert.SerializeObject(viewObj.Code), SolidWorks.Interop.swconst.swCustomPropertyAddOption_e.swCustomPropertyReplaceValue)
                End If

            End If
        Next
        swModel.GraphicsRedraw2()

    End Sub

    ''' <summary>
    ''' Looks for the note named after the dimension, first in the current sheet's views. If it is
    ''' not there, it walks every view from the drawing's first view, following each view's chain of
    ''' notes. It returns Nothing when no note has that exact name.
    ''' </summary>
    Public Function GetDispDimensionNote(ByRef swDispDimension As DisplayDimension, ByRef swModel As ModelDoc2) As Note
        Dim swSelectionMgr As SelectionMgr = swModel.SelectionManager
        Dim DisplayDimensioNoteName As String = GetHoleCallout_DispDimensioNoteName(swDispDimension)
        Dim swDrawing As DrawingDoc = CType(swModel, DrawingDoc)

        Dim DisplayDimensionNote As Note = Nothing

        DisplayDimensionNote = GetDispDimensionNote_PriorityMethod(DisplayDimensioNoteName, swDrawing)

        If DisplayDimensionNote Is Nothing Then
            Dim swView As SolidWorks.Interop.sldworks.View = Nothing
            swView = swDrawing.GetFirstView
            swModel.ClearSelection2(True)
            Dim swHasBeenFound As Boolean = False
            ' Both loops stop on a match, and the outer loop advances only while nothing is found,
            ' so the matching note survives the loops.
            While Not swView Is Nothing AndAlso Not swHasBeenFound
                DisplayDimensionNote = swView.GetFirstNote()
                While Not DisplayDimensionNote Is Nothing AndAlso Not swHasBeenFound
                    Dim swDispDimAnnot As Annotation = DisplayDimensionNote.GetAnnotation()
                    If DisplayDimensionNote.GetName = DisplayDimensioNoteName Then
                        swHasBeenFound = True
                        Exit While
                    End If
                    DisplayDimensionNote = DisplayDimensionNote.GetNext()
                End While

                If Not swHasBeenFound Then
                    swView = swView.GetNextView()
                End If
            End While

            If Not swHasBeenFound Then
                DisplayDimensionNote = Nothing
            End If
        End If
        Return DisplayDimensionNote
    End Function

    ''' <summary>
    ''' Scans only the current sheet's views and returns the first note whose name matches exactly.
    ''' swNote is reset after each view without a match, because For Each leaves it on the last note
    ''' visited.
    ''' </summary>
    Private Function GetDispDimensionNote_PriorityMethod(ByRef DisplayDimensioNoteName As String, ByRef swDrawing As DrawingDoc) As Note
        Dim swSheetTest As Sheet = swDrawing.GetCurrentSheet
        Dim SheetViewsTest As Object = swSheetTest.GetViews

        Dim swview As SolidWorks.Interop.sldworks.View = Nothing
        Dim swNote As Note = Nothing
        Dim HasDisplayDimNoteBeenFound = False
        For Each swview In SheetViewsTest
            ' The note count is used as a Boolean, so views without notes are skipped.
            If swview.GetNoteCount Then
                Dim notes = swview.GetNotes
                For Each swNote In notes
                    If swNote.GetName = DisplayDimensioNoteName Then
                        HasDisplayDimNoteBeenFound = True
                        Exit For
                    End If
                Next
                If HasDisplayDimNoteBeenFound Then
                    Exit For
                Else
                    swNote = Nothing
                End If
            End If
        Next
        Return swNote

    End Function

    ''' <summary>
    ''' Builds the note name from the selection name with "@" replaced by "-". For example,
    ''' "D1@Drawing View1" gives "DDN_NOTE_D1-Drawing View1".
    ''' </summary>
    Public Function GetHoleCallout_DispDimensioNoteName(ByRef swDimension As DisplayDimension) As String
        Dim DisplayDimensioNoteName = swDimension.GetNameForSelection()

        DisplayDimensioNoteName = DisplayDimensioNoteName.Replace("@", "-")

        Return String.Format("{0}{1}", DISPLAY_DIMENSION_HOLECALLOUT_NOTE_PREFIX, DisplayDimensioNoteName)
    End Function
    ''' <summary>
    ''' Deletes the dimension's note if one exists. Select3 with Append False makes the note the
    ''' whole selection, which DeleteSelection2 then removes. Nothing is deleted unless the text
    ''' point has three coordinates and the selection succeeds.
    ''' </summary>
    Public Sub RemoveHoleCalloutDimensionNoteIfExisting(ByRef swDispDimension As DisplayDimension, ByRef swModel As ModelDoc2)
        Dim swDispDimNote As Note = GetDispDimensionNote(swDispDimension, swModel)
        If Not swDispDimNote Is Nothing Then
            Dim swDispDimAnnot As Annotation = swDispDimNote.GetAnnotation()

            Dim MCVecOffset() As Double = CType(swDispDimNote.GetTextPoint2(), Double())

            If MCVecOffset.Length = 3 AndAlso swDispDimAnnot.Select3(False, Nothing) Then
                swModel.Extension.DeleteSelection2(swDeleteSelectionOptions_e.swDelete_Absorbed)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Acts only on hole callouts. It updates the existing note, or creates one when
    ''' insertNewNoteIfNeeded is True. It then writes the text, centres it, and places it under the
    ''' dimension's annotation.
    ''' </summary>
    Public Sub SetHoleCalloutDimensionNote(ByRef swDispDimension As DisplayDimension, ByRef swModel As ModelDoc2, Treatedtext As String, ByRef ViewName As String, Optional ByVal insertNewNoteIfNeeded As Boolean = False)
        If swDispDimension.IsHoleCallout Then
            Dim MCVecOffset() As Double = {0, 0}

            Dim swDispDimNote As SolidWorks.Interop.sldworks.INote = GetDispDimensionNote(swDispDimension, swModel)
            MCVecOffset = CType(CType(swDispDimension.GetAnnotation, IAnnotation).GetPosition, Double())

            If Not swDispDimNote Is Nothing OrElse insertNewNoteIfNeeded Then
                If swDispDimNote Is Nothing Then

                    ' The view is selected by name before InsertNote creates the note.
                    swModel.Extension.SelectByID2(ViewName, "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0)


                    swDispDimNote = swModel.InsertNote(Treatedtext)

                    Dim DispDimensionNoteName = GetHoleCallout_DispDimensioNoteName(swDispDimension)
                    Dim isBalloonNameChanged = swDispDimNote.SetName(DispDimensionNoteName)
                    ' SetName is retried up to five more times until GetName reports the wanted
                    ' name; the error box appears when the last SetName call returned False.
                    Dim NoteNameRetries = 5
                    While Not swDispDimNote.GetName = DispDimensionNoteName AndAlso NoteNameRetries > 0
                        NoteNameRetries -= 1
                        isBalloonNameChanged = swDispDimNote.SetName(DispDimensionNoteName)
                    End While

                    If Not isBalloonNameChanged Then
                        System.Windows.Forms.MessageBox.Show(CStr(SWFunctions.FormatNumber(0, 0)) & "Failed to set note name: " & DispDimensionNoteName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If

                swDispDimNote.SetText(Treatedtext)
                swDispDimNote.SetTextJustification(SolidWorks.Interop.swconst.swTextJustification_e.swTextJustificationCenter)
                ' The note is lowered by its height times 0.9 for each line break in the
                ' dimension's callout, prefix and suffix text. For example, if GetTextBreakLines
                ' returned 2 and the note height were 0.005, the note would sit 0.009 below the
                ' annotation point.
                Dim NotePositionAdjustFactor As Double = TextHelper.GetTextBreakLines(GetDispDimensionVisibleText(swDispDimension)) * 0.9
                swDispDimNote.SetTextPoint(
            x:=MCVecOffset(0),
            y:=MCVecOffset(1) - swDispDimNote.GetHeight * NotePositionAdjustFactor,
            z:=0)
            End If
        End If
    End Sub

    Public Function GetCurrentSavedObjects(ByRef swModel As ModelDoc2, ByRef swSheet As Sheet) As List(Of ViewObjectHelper.ViewObj)
        Dim objects As New List(Of ViewObjectHelper.ViewObj)

        Return objects
    End Function

    ''' <summary>
    ''' Named, projected and standard views count as priority views and receive new group numbers
    ''' before all other views.
    ''' </summary>
    Public Function IsViewTypeOnPriotity(viewType As swDrawingViewTypes_e) As Boolean
        Return viewType = swDrawingViewTypes_e.swDrawingNamedView OrElse viewType = swDrawingViewTypes_e.swDrawingProjectedView OrElse viewType = swDrawingViewTypes_e.swDrawingStandardView
    End Function

    ''' <summary>
    ''' Replaces Vectors with the order chosen by the setting. The two angular orders sort around
    ''' the view's position, clockwise or counter-clockwise. The three reading orders call
    ''' SortViewUsableInfoList with the flag pairs shown. Any other value leaves the list as it is.
    ''' </summary>
    Public Sub OrderVectorsAccordingToSettings(ByRef viewObj As ViewObjectHelper.ViewObj, ByRef Vectors As List(Of MCVector), ApplySetting As ViewObjectHelper.Direction_e)
        Select Case ApplySetting
            Case ViewObjectHelper.Direction_e.ClockWise
                Vectors = GeometryUtils.SortByAngle(Vectors, viewObj.Position, True)
            Case ViewObjectHelper.Direction_e.CounterClockWise
                Vectors = GeometryUtils.SortByAngle(Vectors, viewObj.Position, False)
            Case ViewObjectHelper.Direction_e.LeftToRight
                Vectors = GeometryUtils.SortViewUsableInfoList(Vectors, False, True)
            Case ViewObjectHelper.Direction_e.LeftToRight_TopToBottom
                Vectors = GeometryUtils.SortViewUsableInfoList(Vectors, False, False)
            Case ViewObjectHelper.Direction_e.TopToBottom
                Vectors = GeometryUtils.SortViewUsableInfoList(Vectors, True, False)
        End Select
    End Sub

    Public Sub ShowDisplayDimensionData(ByRef swDispDim As SolidWorks.Interop.sldworks.DisplayDimension)
        Dim swDim As SolidWorks.Interop.sldworks.Dimension = CType(swDispDim.GetDimension(), Dimension)
        Dim swAnn As SolidWorks.Interop.sldworks.Annotation = CType(swDispDim.GetAnnotation(), Annotation)
    End Sub

    ''' <summary>
    ''' Joins the callout below, callout above, suffix and prefix texts in that order, each
    ''' non-empty part followed by a newline. For example, a prefix "2X" alone gives "2X" plus one
    ''' newline. SetHoleCalloutDimensionNote uses the result to estimate how many lines the note
    ''' must clear.
    ''' </summary>
    Public Function GetDispDimensionVisibleText(ByRef swDispDim As SolidWorks.Interop.sldworks.DisplayDimension) As String
        Dim swDim As SolidWorks.Interop.sldworks.Dimension = CType(swDispDim.GetDimension(), Dimension)

        Dim VText As String = String.Empty

        Dim DimensionPartsToCheck() As SolidWorks.Interop.swconst.swDimensionTextParts_e = {swDimensionTextParts_e.swDimensionTextCalloutBelow, swDimensionTextParts_e.swDimensionTextCalloutAbove, swDimensionTextParts_e.swDimensionTextSuffix, swDimensionTextParts_e.swDimensionTextPrefix}

        For Each currentPart In DimensionPartsToCheck
            Dim VtextPart = swDispDim.GetText(CInt(currentPart))
            If Not VtextPart = String.Empty Then VText &= $"{VtextPart}{Environment.NewLine}"
        Next

        Return VText
    End Function

End Module
