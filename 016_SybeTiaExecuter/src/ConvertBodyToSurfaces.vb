' Turns each face of a selected solid body in a part into its own surface feature. Execute gets
' the part document through ModelDoc_getDoc and reads the first selected object as the body.
' SplitBodyFaces then asks the SolidWorks modeler for a single-face sheet body for each face and
' inserts each sheet into the part as a feature. Load must supply the application object before
' Execute runs. One MCEProgressConsole carries all messages, and its step total is reset to the
' face count once the faces are known.
Imports System.Collections.Generic
Imports SybeTia.CCLib.Interface
Imports SybeTia.CCLib.Helpers
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
Imports System.Runtime.InteropServices
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models

<Guid("CB6F234F-C05F-4EE6-9F74-3DB1AA3DB6AB")>
Public Class ConvertBodyToSurfaces
    Implements IMCETool

    Private swApp As SldWorks
    Private _View As MCEProgressConsole = New MCEProgressConsole(5)
    Property ToolData As Tool Implements IMCETool.ToolData
        Get
            Return _ToolData
        End Get
        Set(value As Tool)
            value.Title = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ConvertBodyToSurfaces.TITLE
            _ToolData = value
        End Set
    End Property
    Private _ToolData As Tool

    Public Property _ConfigView As toolSettingsMenu = New toolSettingsMenu(Me)
    Public Function GetConfigView(cfgs As List(Of MCEToolConfig)) As Object Implements IMCETool.GetConfigView
        _ConfigView.SetCfgs(cfgs)
        Return _ConfigView
    End Function
    Function GetDefaultConfig() As MCEToolConfig Implements IMCETool.GetDefaultConfig
        Return New MCEToolConfig With {.Name = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DEFAULT_CONFIGURATION_TITLE}
    End Function

    Sub Load(swApp As SldWorks) Implements IMCETool.Load
        Me.swApp = swApp
    End Sub

    Public Sub Execute() Implements IMCETool.Execute
        _View.Reset()
        ' When ModelDoc_getDoc yields Nothing, the else branch reports that the tool works only on
        ' part documents.
        Dim swModel As ModelDoc2 = ModelDoc_getDoc(swApp, swDocumentTypes_e.swDocPART)
        If Not swModel Is Nothing Then
            Try
                ' Index 1 with mark -1 takes the first selected item whatever its selection mark.
                ' If that item is not a body, the conversion throws and the catch below reports
                ' the error.
                Dim body As Body2 = CType(swModel.SelectionManager, SelectionMgr).GetSelectedObject6(1, -1)
                If Not body Is Nothing Then
                    SplitBodyFaces(swModel, body)
                Else
                    _View.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ConvertBodyToSurfaces.NO_SELECTED_BODIES_ERROR_MESSAGE, Drawing.Color.Red)
                End If
            Catch ex As Exception
                _View.AddMessage(ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message))
            End Try
        Else
            _View.AddMessage(ExecutionCommonErrorMessagesGenerator.OnlyAvaiableOnSwDocuments(swDocumentTypes_e.swDocPART))
        End If
        _View.Finish()
    End Sub
    ''' <summary>
    ''' Works one face at a time, so a body with N faces adds N new sheet features to the part. The
    ''' source body is never removed.
    ''' </summary>
    Sub SplitBodyFaces(part As PartDoc, body As Body2)
        Dim modler As Modeler = swApp.GetModeler()
        Dim FacesArr As Object = body.GetFaces()

        ' For a body with 6 faces, UBound is 5. The loop runs 6 times and the messages read 1 / 6
        ' through 6 / 6.
        _View.Reset(UBound(FacesArr) + 1)
        For thisFaceIndex As Integer = 0 To UBound(FacesArr)
            _View.AddStep()
            _View.AddMessage($"{LocalesManager.CurrentLocale.SECTIONS.TOOLS.ConvertBodyToSurfaces.FACE_TREATMENT_PROGRESS_MESSAGE}: {thisFaceIndex + 1} / {UBound(FacesArr) + 1}")
            Dim currentFace As Face2 = FacesArr(thisFaceIndex)
            ' CreateSheetFromFaces takes an array, so the current face is wrapped in a one-element
            ' array to get a sheet made from that face alone.
            Dim fs(0) As Face2

            fs(0) = currentFace

            Dim currentSheet As Body2 = modler.CreateSheetFromFaces(fs)
            part.CreateFeatureFromBody3(currentSheet, True, 2)
        Next
    End Sub

    Public Function GetConsoleView() As Object Implements IMCETool.GetConsoleView
        Return _View
    End Function

    ''' <summary>
    ''' Returns Nothing because this tool has no view besides its console.
    ''' </summary>
    Public Function GetMainView() As Object Implements IMCETool.GetMainView
        Return Nothing
    End Function

    Public Sub SetCurrentConfig(config As MCEToolConfig) Implements IMCETool.SetCurrentConfig
    End Sub

    Public Function GetLocale() As Object Implements IMCETool.GetLocale
        Return LocalesManager.CurrentLocale.SECTIONS.TOOLS.ConvertBodyToSurfaces
    End Function
End Class
