' Shows a SolidWorks model's configuration names in a checked list box and returns those the user
' ticks; Load must run first to fill the list.
Imports System.ComponentModel
Imports SolidWorks.Interop.sldworks
Public Class ucVisualizeRenderConfiguration

    Private Property ConfigsNames As BindingList(Of String) = New BindingList(Of String)

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        ' Binding to the BindingList lets Load's Clear and Add calls refresh the shown items.
        clbConfigs.DataSource = ConfigsNames
        clbConfigs.UseCompatibleTextRendering = False
    End Sub

    Public Sub Load(ByRef swModel As ModelDoc2)
        Dim cfgs As String() = swModel.GetConfigurationNames
        ' Clearing first means loading another model replaces the names instead of appending to
        ' them.
        ConfigsNames.Clear()
        For Each cfg As String In cfgs
            ConfigsNames.Add(cfg)
        Next
    End Sub

    Public Function GetCheckedConfigs() As List(Of String)
        Dim r As New List(Of String)

        For Each itm As String In clbConfigs.CheckedItems
            r.Add(itm)
        Next

        Return r
    End Function


End Class
