' A dialog that lets the user write decoder code with angle-bracket placeholders, beside icons of
' the allowed software object instances and a tree of model properties built from them. The
' constructor stores the starting code, the allowed instances and the tool data. On Load the form
' applies localized titles and server-hosted button icons, then LoadAllowedObjects rebuilds the
' icons and the tree, and the code is validated once. Each text edit re-validates the placeholders
' against every tree path, and double-clicking a tree label appends a placeholder. Confirm copies
' the text into ResultedCode.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Imports SybeTia.CCLib
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Const
Imports SybeTia.CLib.Helpers
Imports SybeTia.CLib.Models
Imports SybeTia.Decoder
Imports SybeTia.Decoder.Helper
Public Class ToolDecoderEditorMenu



    ''' <summary>
    ''' Drives both the icon strip and the property tree. It must be non-null by Load, because
    ''' LoadAllowedObjects enumerates it and calls ToArray on it.
    ''' </summary>
    Private Property Allowed_SWObjectInstances As List(Of MCDAllowedSWObjectInstanceBlock_e)
    Private Property ToolInfo As Tool

    ''' <summary>
    ''' The resulted code from the editor menu
    ''' </summary>
    ''' <returns></returns>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    Public Property ResultedCode As String = String.Empty

    ''' <summary>
    ''' Constructor of Tool Decoder editor menu
    ''' </summary>
    ''' <param name="DecoderAvailableDocs"></param>
    ''' <param name="code"></param>
    Public Sub New(ByVal DecoderAvailableDocs As List(Of MCDAllowedSWObjectInstanceBlock_e), ByRef code As String, ByRef TargetToolData As Tool)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ResultedCode = code

        'Set the allowed objects
        Me.tbCodeWriting.Text = code
        ' These fields are only stored here. The tree is built later, on Load, which then re-runs
        ' validation so the shown status matches the allowed objects.
        Me.Allowed_SWObjectInstances = DecoderAvailableDocs
        Me.ToolInfo = TargetToolData


    End Sub

    ''' <summary>
    ''' When the Dcoder Editor menu loads
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ToolDecoderEditorMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Title
        Me.gbAcceptedGroups.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DECODER.EDITORUI.ALLOWED_SWOBJECT_OPTION_GROUPBOX_TITLE
        Me.gbCodeWrite.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DECODER.EDITORUI.CODE_WRITING_GROUPBOX_TITLE
        Me.gbModelViewer.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.DECODER.EDITORUI.MODEL_PREVIEWER_GROUPBOX_TITLE

        'Image - btnConfirm
        Me.btnConfirm.Text = ""
        ' The button text is cleared so only the icon shows. The image is fetched from the
        ' configured server endpoint each time the form loads.
        Me.btnConfirm.Image = ImageProcessor.GetImageFromUrl($"{Storage.StorageManager.Instance.CONFIGS.SERVER_ENDPOINT}publicmedia/decoder/confirm.png")
        Me.btnConfirm.ImageAlign = ContentAlignment.MiddleCenter
        Me.btnConfirm.TextAlign = ContentAlignment.MiddleCenter
        Me.btnConfirm.TextImageRelation = TextImageRelation.ImageAboveText
        Me.btnConfirm.FlatStyle = FlatStyle.Flat
        Me.btnConfirm.FlatAppearance.BorderSize = 1
        Me.btnConfirm.FlatAppearance.BorderColor = Color.LightGray


        'Image - btnCancel
        Me.btnCancel.Text = ""
        Me.btnCancel.Image = ImageProcessor.GetImageFromUrl($"{Storage.StorageManager.Instance.CONFIGS.SERVER_ENDPOINT}publicmedia/decoder/cancel.png")
        Me.btnCancel.ImageAlign = ContentAlignment.MiddleCenter
        Me.btnCancel.TextAlign = ContentAlignment.MiddleCenter
        Me.btnCancel.TextImageRelation = TextImageRelation.ImageAboveText
        Me.btnCancel.FlatStyle = FlatStyle.Flat
        Me.btnCancel.FlatAppearance.BorderSize = 1
        Me.btnCancel.FlatAppearance.BorderColor = Color.LightGray


        'Load allowed objects - Load Model tree - Return created code
        'Add allowed objects
        LoadAllowedObjects()

        'Validate written code - (re-validate if allowed objects changed)
        Call tbCodeWriting_TextChanged(Me.tbCodeWriting, Nothing)

    End Sub

    ''' <summary>
    ''' Load the allowed objects
    ''' </summary>
    Public Sub LoadAllowedObjects()

        ' The controls are copied into an array before clearing so they can be disposed without
        ' changing the live collection while looping. With zero controls, the array has bounds
        ' (-1) and is empty.
        Dim oldControls(Me.flpAllowedSWObjects.Controls.Count - 1) As Control
        Me.flpAllowedSWObjects.Controls.CopyTo(oldControls, 0)
        Me.flpAllowedSWObjects.Controls.Clear()
        For Each oldControl In oldControls
            Dim oldPic = TryCast(oldControl, PictureBox)
            If oldPic IsNot Nothing AndAlso oldPic.Image IsNot Nothing Then
                ' Each icon bitmap was created by an earlier call, so it is disposed here before
                ' its control. Repeated reloads then leave no images behind.
                oldPic.Image.Dispose()
                oldPic.Image = Nothing
            End If
            oldControl.Dispose()
        Next

        ' One icon is added per list entry, in list order. Duplicate entries give duplicate icons.
        For Each item In Me.Allowed_SWObjectInstances

            Dim pic = New PictureBox()
            ' The file name uses the enum's integer value; a member with value 3 loads sw_3.png.
            ' The Tag keeps the enum value itself.
            pic.Image = ImageProcessor.GetImageFromUrl($"{Storage.StorageManager.Instance.CONFIGS.SERVER_ENDPOINT}publicmedia/decoder/information_blocks/sw_{CInt(item)}.png")
            pic.SizeMode = PictureBoxSizeMode.Zoom
            pic.Width = 20
            pic.Height = 20
            pic.Tag = item
            Me.flpAllowedSWObjects.Controls.Add(pic)

        Next


        ' The tree is rebuilt from the MCDInstance_Model type, filtered by the allowed instances
        ' and tool data. Its node paths are the only placeholders that validation accepts.
        Me.tvModelsView.Nodes.Clear()
        Dim Nodes = MCD_TreeBuilder_Editor.BuildPropertyTree(GetType(MCDInstance_Model), Me.Allowed_SWObjectInstances.ToArray(), Me.ToolInfo)
        Me.tvModelsView.Nodes.AddRange(Nodes.ToArray())


    End Sub


    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles rtbCodeWrittingSatusMessage.Click

    End Sub

    Private Sub gbCodeWrite_Enter(sender As Object, e As EventArgs) Handles gbCodeWrite.Enter

    End Sub

    ''' <summary>
    ''' When Code writing textbox changes validate written code and display the status
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub tbCodeWriting_TextChanged(sender As Object, e As EventArgs) Handles tbCodeWriting.TextChanged

        ' Red is set first as the default. The status box is then handed to ValidateNodePaths
        ' along with the code.
        Me.rtbCodeWrittingSatusMessage.ForeColor = Color.Red


        'Validate written code
        Try
            'Validate code
            Dim enteredCode = Me.tbCodeWriting.Text
            ' Every path in the tree is collected, joined with the decoder separator, as the set
            ' of valid placeholder paths.
            Dim AvailableNodes = Helper.MCD_TreeBuilder_Editor.Validation.GetAllTreeViewPaths(Me.tvModelsView, DecoderManager.SeparatorCharString)
            ' The lazy pattern captures each bracketed text separately; "<P>x<Q>" yields P and Q
            ' rather than one span from the first < to the last >.
            Helper.MCD_TreeBuilder_Editor.Validation.ValidateNodePaths(enteredCode, AvailableNodes, Me.rtbCodeWrittingSatusMessage, "<(.*?)>")

        Catch ex As Exception
            ' The exception message is injected into the localized invalid-code text under the
            ' CODE_PATH key. The status stays red.
            Dim replacements As New Dictionary(Of String, String) From {
                {"CODE_PATH", ex.Message}
            }
            Me.rtbCodeWrittingSatusMessage.Text = LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.DECODER.EDITORUI.WRITED_CODE_INVALID_MESSAGE, replacements)
        End Try

    End Sub

    Private Sub trModelsTree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvModelsView.AfterSelect

    End Sub

    ''' <summary>
    ''' Get the close buttons from the editor
    ''' </summary>
    ''' <returns></returns>
    Public Function GetCloseButtons() As System.Windows.Forms.Button()
        ' Returns Cancel first and Confirm second. Neither click handler closes the form.
        Return {Me.btnCancel, Me.btnConfirm}
    End Function

    ''' <summary>
    ''' Only this handler updates ResultedCode. Otherwise it keeps the code passed to the
    ''' constructor.
    ''' </summary>
    Private Sub btnConfirm_Click(sender As Object, e As EventArgs) Handles btnConfirm.Click

        'Set resulted code
        ResultedCode = Me.tbCodeWriting.Text

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click


    End Sub

    Private Sub tvModelsView_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvModelsView.NodeMouseDoubleClick

        Dim hit = tvModelsView.HitTest(e.Location)
        ' Only double-clicks on the label text insert a path. A hit on the expand glyph or on
        ' blank row space adds nothing.
        If hit.Location = TreeViewHitTestLocations.Label Then
            Dim prop_path As String = Helper.MCD_TreeBuilder_Editor.GetFullNodePath(e.Node)
            Dim code_to_write As String = $"<{prop_path}>"

            ' AppendText adds the placeholder at the end regardless of the caret. It raises
            ' TextChanged, so the new placeholder is validated immediately.
            Me.tbCodeWriting.AppendText(code_to_write)
        End If

    End Sub


End Class
