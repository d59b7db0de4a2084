Imports SybeTia.Decoder

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class UserControlEditor
    Inherits UserControl

    'Requise par le Concepteur Windows Form

    ''' <summary>
    ''' These fields are not WithEvents, so no Handles clause can subscribe to their events.
    ''' </summary>
    Private objHandler As SWOODXMLObjHandler
    Private currentDoc As SWOODMat
    Private ConsoleView As MCEProgressConsole

    ''' <summary>
    ''' Both lists are Nothing until assigned, so reading a member before then raises
    ''' NullReferenceException.
    ''' </summary>
    Private filteredEdgeBands As List(Of SWOODMatEdgeBand)
    Private filteredMaterials As List(Of SWOODMatMaterial)

    ''' <summary>
    ''' Stays Nothing until a path is assigned, so code that reads it must allow for Nothing.
    ''' </summary>
    Private CURRENT_FILE_PATH As String

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' A False value means the call came from the finalizer, where other managed objects
            ' may already be finalized, so only the explicit Dispose path touches them. Components
            ' is also Nothing when the designer created no component needing disposal.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base UserControl disposes its child controls and releases the window handle, so
            ' this call must not be skipped.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
