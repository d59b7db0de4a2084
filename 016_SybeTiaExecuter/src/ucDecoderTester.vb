' Provides a control for testing decoder codes against the open SolidWorks document. Rebuild turns
' the document, plus a selected feature in a part or a selected sheet in a drawing, into a decoder
' model instance and fills the tree view with that instance's nodes. Every edit to the code box
' decodes its text against that instance. Double-clicking a node label appends the node's path as
' a code, which triggers a new decode.
Imports SybeTia.CCLib.Models
Imports SybeTia.CLib.Models
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SybeTia.Decoder.Helper.MCD_ObjectHelper
Imports System.Windows.Forms


Public Class ucDecoderTester
    Private Property _ConsoleView As MCEProgressConsole
    Private Property swModel As ModelDoc2
    Private Property swApp As SldWorks
    ''' <summary>
    ''' Set by Rebuild and read by every decode; it stays Nothing until a Rebuild gets as far as
    ''' constructing it.
    ''' </summary>
    Private Property DecoderModelInstance As SybeTia.Decoder.MCDInstance_Model

    Private Sub gbTree_Enter(sender As Object, e As EventArgs) Handles gbTree.Enter

    End Sub

    Sub ucDecoderTester_Load(sender As Object, e As EventArgs) Handles Me.Load
        lblInsertCode.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DecoderTester.INSERT_CODE_TO_PREVIEW_TITLE
        lblInsertCode.UseCompatibleTextRendering = False
        lblCodeResultPreview.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DecoderTester.CODE_PREVIEW_RESULT_TITLE
        lblCodeResultPreview.UseCompatibleTextRendering = False
        gbTree.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DecoderTester.INSTANCE_TREE_VISUALIZER_TITLE
        gbCodePreview.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DecoderTester.INSTANCE_VISUALIZER_BY_CODE_TITLE
    End Sub

    Public Sub New(ByRef ConsoleView As MCEProgressConsole)
        InitializeComponent()

        Me._ConsoleView = ConsoleView
    End Sub
    Public Sub Rebuild(ByRef SldWorks As SldWorks, ByRef swModel As ModelDoc2)
        Try
            Me.swApp = SldWorks
            Me.swModel = swModel
            ' Cleared up front: if a later step throws, the tree stays empty while
            ' DecoderModelInstance may still hold the previous build.
            Me.tvMCDModelTree.Nodes.Clear()

            Dim swCutList As Decoder.Interfaces.IMCD_SW_CutList = Nothing
            Dim SwSheet As Decoder.Interfaces.IMCD_SW_Sheet = Nothing

            Dim swSelMgr As SelectionMgr = swModel.SelectionManager

            Dim DecoderModelDoc As Decoder.Interfaces.IMCD_SW_Doc = SybeTia.Decoder.Helper.MCD_ObjectHelper.GenerateDoc(swModel, Nothing, 1)


            ' A mark of -1 counts selections regardless of their mark; SolidWorks selection
            ' indexes start at 1, hence the 1-to-selCount loops.
            Dim selCount As Integer = swSelMgr.GetSelectedObjectCount2(-1)




            If selCount > 0 Then


                If GetDocType(swModel) = swDocumentTypes_e.swDocPART Then


                    ' DirectCast assumes the generated doc for a part implements the part
                    ' interface; if it does not, the InvalidCastException lands in the outer
                    ' Catch.
                    Dim swPart = DirectCast(DecoderModelDoc, Decoder.Interfaces.IMCD_SW_Part)

                    For selIndex As Integer = 1 To selCount

                        Dim selObj = swSelMgr.GetSelectedObject6(selIndex, -1)

                        If TypeOf (selObj) Is Feature Then

                            Dim swFeat As Feature = selObj

                            Try
                                ' Only the first selected feature that GenerateCutList accepts is
                                ' used; features it rejects are skipped silently and the loop
                                ' tries the next selection, leaving swCutList Nothing if none
                                ' succeeds.
                                swCutList = SybeTia.Decoder.Helper.MCD_ObjectHelper.GenerateCutList(swPart, swFeat, Nothing)
                                Exit For
                            Catch

                            End Try

                        End If



                    Next


                ElseIf GetDocType(swModel) = swDocumentTypes_e.swDocDRAWING Then

                    Dim swDraw = DirectCast(DecoderModelDoc, Decoder.Interfaces.IMCD_SW_Drawing)

                    For selIndex As Integer = 1 To selCount

                        Dim selObj = swSelMgr.GetSelectedObject6(selIndex, -1)

                        If TypeOf (selObj) Is Sheet Then

                            Dim swSelSheet As Sheet = selObj

                            Try
                                ' Same rule for drawings: the first selected sheet that converts
                                ' wins, and SwSheet stays Nothing if none does.
                                SwSheet = SybeTia.Decoder.Helper.MCD_ObjectHelper.GenerateSheet(swDraw, swSelSheet)
                                Exit For
                            Catch

                            End Try

                        End If



                    Next


                End If


            End If

            ' At most one of SwSheet and swCutList is set, because the If/ElseIf fills only one of
            ' them; with nothing usable selected, both are passed as Nothing.
            Dim ModelProperty As New SybeTia.Decoder.Models.MCD_SW(New CCLib.Models.solidworksapi.SWVersion(Me.swApp), DecoderModelDoc, SwSheet, swCutList)
            Me.DecoderModelInstance = New SybeTia.Decoder.MCDInstance_Model(ModelProperty, DecoderModelDoc, Nothing)
            Dim rootNode As TreeNode = SybeTia.Decoder.Helper.MCD_TreeBuilder.BuildTree(Me.DecoderModelInstance)

            ' The root node itself is not shown; its children become the top-level nodes of the
            ' tree view.
            For Each node As TreeNode In rootNode.Nodes
                Me.tvMCDModelTree.Nodes.Add(node)
            Next



        Catch ex As Exception
            Me._ConsoleView.AddMessage(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.EXECUTION_ERROR_MESSAGE & ": " & ex.Message, Nothing)
        End Try

    End Sub

    Private Sub tbInsertCode_TextChanged(sender As Object, e As EventArgs) Handles tbInsertCode.TextChanged
        Try

            ' Re-decodes the whole text on each keystroke or appended code, so the preview tracks
            ' the box contents.
            Me.tbInsertedCodePreview.Text = Decoder.Helper.MCD_ObjectHelper.Get_Decoded_Value(Me.tbInsertCode.Text, Me.DecoderModelInstance)

        Catch ex As Exception
            'create dictionary with (tag_name, value)

            Dim tag_replaces = New Dictionary(Of String, String) From {
                {"ERROR_MESSAGE", ex.Message}
              }

            'replace all "%tag%" with "value"
            Me.tbInsertedCodePreview.Text = CCLib.Helpers.LocalesManager.InjectPropertyValues(
                CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DecoderTester.INSERTED_CODE_PREVIEW_ERROR_MESSAGE,
                tag_replaces
              )

        End Try
    End Sub

    Private Sub tbInsertedCodePreview_TextChanged(sender As Object, e As EventArgs) Handles tbInsertedCodePreview.TextChanged

    End Sub

    Private Sub tvMCDModelTree_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvMCDModelTree.AfterCheck

    End Sub

    Private Sub tvMCDModelTree_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvMCDModelTree.NodeMouseDoubleClick
        Try

            Dim hitTestInfo As TreeViewHitTestInfo = tvMCDModelTree.HitTest(e.Location)

            ' Only double-clicks on the label text count; clicking the expand glyph or beside a
            ' node inserts nothing.
            If hitTestInfo.Location = TreeViewHitTestLocations.Label Then

                Dim fullPath As String = SybeTia.Decoder.Helper.MCD_TreeBuilder_Editor.GetFullNodePath(e.Node)

                ' A path P becomes the code <P>; appending it fires tbInsertCode_TextChanged,
                ' which decodes the updated text at once.
                Dim code As String = $"<{fullPath}>"

                tbInsertCode.AppendText(code)
            End If

        Catch ex As Exception
            Me._ConsoleView.AddMessage(CCLib.Helpers.ExecutionCommonErrorMessagesGenerator.DefaultExceptionError(ex.Message), Nothing)
        End Try
    End Sub


End Class
