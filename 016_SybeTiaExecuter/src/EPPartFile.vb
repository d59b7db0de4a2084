' Holds one part row for the export-files list. Component-model attributes mark ToExport as the
' only editable property, and hide FilePath, Flag and IsVisible from browsing. GetColumnHeaders
' supplies the header text for each property's column.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CLib

Public Class EPPartFile
    ''' <summary>
    ''' Starts a row that is visible and not marked for export, with empty text fields and an empty
    ''' flag list, so no property is Nothing before it is filled in.
    ''' </summary>
    Public Sub New()
        ToExport = False
        FilePath = String.Empty
        FullName = String.Empty
        Title = String.Empty
        ConfigurationName = String.Empty
        ' The instance count starts at 1, not 0.
        Instance = 1
        Flag = New List(Of EPPartFileFlag_e)
        IsVisible = True
    End Sub

    <Editable(True)>
    Public Property ToExport() As Boolean
    <Browsable(False)>
    Public Property FilePath() As String
    <Editable(False)>
    Public Property FullName() As String
    <Editable(False)>
    Public Property Title() As String
    <Editable(False)>
    Public Property ConfigurationName() As String
    <Editable(False)>
    Public Property Instance() As Integer
    <Browsable(False)>
    Public Property Flag() As List(Of EPPartFileFlag_e)
    <Browsable(False)>
    Public Property IsVisible() As Boolean

    ''' <summary>
    ''' Keys come from NameOf, so renaming a property renames its key too. The FilePath, Flag and
    ''' IsVisible headers are fixed text ("FilePath", "Flags", "Visible"); the rest come from the
    ''' current locale.
    ''' </summary>
    Public Shared Function GetColumnHeaders() As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {
            {NameOf(FilePath), NameOf(FilePath)},
            {NameOf(FullName), LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.FULLNAME_COLUMN_TITLE},
            {NameOf(Title), LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.TITLE_COLUMN_TITLE},
            {NameOf(ConfigurationName), LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.CONFIGURATION_COLUMN_TITLE},
            {NameOf(Instance), LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.INSTANCE_COLUMN_TITLE},
            {NameOf(Flag), NameOf(Flag) & "s"},
            {NameOf(IsVisible), "Visible"},
            {NameOf(ToExport), LocalesManager.CurrentLocale.SECTIONS.TOOLS.ExportProjectFiles.OPEN_COLUMN_TITLE}
        }
    End Function
End Class
