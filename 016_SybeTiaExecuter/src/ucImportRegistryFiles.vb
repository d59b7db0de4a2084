' A Windows Forms control that lists registry files with their tags, lets the user filter and
' check files for import, edit tags and the tags linked to each file, and roll back earlier
' imports. Load builds or reuses an IRFInstance for the current output folder and then fills the
' Tags, RegistryFiles and RecoveryFiles lists, which the controls display through data binding.
' CurrentIRFInstance is only created in Load, so the tag and file handlers that save through it
' depend on Load having run first. Progress and errors go to the MCEProgressConsole passed to the
' constructor.
Imports System.ComponentModel
Imports SybeTia.CCLib.Helpers
Imports SybeTia.CCLib.Helpers.FilterableBindingSource
Imports SybeTia.CLib.Helpers

Public Class ucImportRegistryFiles
    ''' <summary>
    ''' Set once in the constructor; every catch block in the control reports its exception message
    ''' here in red.
    ''' </summary>
    Private Property _Console As MCEProgressConsole

    Public Sub New(console As MCEProgressConsole)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Console = console
    End Sub

    ''' <summary>
    ''' Changed only through CFG_OUTPUT_FOLDER_STORAGE_PATH_CHANGE, which reloads everything
    ''' whenever the value differs.
    ''' </summary>
    Private Property OUTPUT_FOLDER_STORAGE_PATH As String = String.Empty
    ''' <summary>
    ''' Wraps RegistryFiles so clbRegs can show a filtered view while the underlying list keeps
    ''' every file.
    ''' </summary>
    Private Property MainListData As FilterableBindingSource = New FilterableBindingSource()
    ''' <summary>
    ''' One list backs clbTags, cbTagsManagementTagTarget and clbSelectedRegistryTags, so adding,
    ''' removing or renaming a tag shows in all three.
    ''' </summary>
    Private Property Tags As BindingList(Of IRFTag) = New BindingList(Of IRFTag)
    ''' <summary>
    ''' Bound directly to cbRegManagementRegTargets, and to clbRegs through MainListData.
    ''' </summary>
    Private Property RegistryFiles As BindingList(Of IRFTarget) = New BindingList(Of IRFTarget)
    ''' <summary>
    ''' Filled by IRFRegBatchExecutor.UpdateRecoveryHistory and shown in dgvRecovery.
    ''' </summary>
    Private Property RecoveryFiles As BindingList(Of IRFRegBatchExecutor.Recovery) = New BindingList(Of IRFRegBatchExecutor.Recovery)

    Private ReadOnly Property CurrentSelectedTag As IRFTag
        Get
            ' Returns Nothing when nothing is selected, for example after the last tag is removed,
            ' so callers must check for Nothing.
            Return If(cbTagsManagementTagTarget.SelectedIndex = -1 OrElse cbTagsManagementTagTarget.SelectedItem Is Nothing, Nothing, CType(cbTagsManagementTagTarget.SelectedItem, IRFTag))
        End Get
    End Property
    Private ReadOnly Property CurrentSelectedReg As IRFTarget
        Get
            Return If(cbRegManagementRegTargets.SelectedIndex = -1 OrElse cbRegManagementRegTargets.SelectedItem Is Nothing, Nothing, CType(cbRegManagementRegTargets.SelectedItem, IRFTarget))
        End Get
    End Property
    ''' <summary>
    ''' Replaced only when it is missing or its OutputFolder no longer matches the stored path.
    ''' </summary>
    Private Property CurrentIRFInstance As IRFInstance


    ''' <summary>
    ''' Binds each list control to its shared collection and applies the current locale's texts to
    ''' the tabs, group boxes, labels and grid columns.
    ''' </summary>
    Private Sub ucImportRegistryFiles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MainListData.SetSource(RegistryFiles)

        clbRegs.DataSource = MainListData
        clbRegs.DisplayMember = "DisplayText"
        clbRegs.ValueMember = "DisplayText"
        clbTags.DataSource = Tags
        clbTags.DisplayMember = "DisplayText"
        clbTags.ValueMember = "ID"

        clbTags.UseCompatibleTextRendering = False
        clbRegs.UseCompatibleTextRendering = False

        gbFilterByTag.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.FILTER_BY_TAG_GROUPBOX
        gbRegsTargets.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.REGISTRY_FILES_TARGETS_GROUPBOX

        cbTagsManagementTagTarget.DataSource = Tags
        cbTagsManagementTagTarget.DisplayMember = "DisplayText"
        cbTagsManagementTagTarget.ValueMember = "ID"

        clbSelectedRegistryTags.DataSource = Tags
        clbSelectedRegistryTags.DisplayMember = "DisplayText"
        clbSelectedRegistryTags.ValueMember = "ID"

        cbRegManagementRegTargets.DataSource = RegistryFiles
        cbRegManagementRegTargets.DisplayMember = "DisplayText"
        cbRegManagementRegTargets.ValueMember = "DisplayText"

        ' Turned off so the grid shows only its designer columns, not one column per public
        ' property of Recovery.
        dgvRecovery.AutoGenerateColumns = False

        dgvRecoveryTxtColName.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.RECOVERY_FILES_NAME_COLUMN
        tpReverseExecution.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.RECOVERY_TAB
        dgvRecoveryBtnColAction.HeaderText = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.RECOVERY_FILES_ACTION_COLUMN
        dgvRecoveryBtnColAction.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.RECOVERY_FILES_ACTION_BUTTON_TITLE

        AddHandler dgvRecovery.CellContentClick, AddressOf DGVRecovery_CellContentClick
        dgvRecovery.DataSource = RecoveryFiles

        tpPageRegistryList.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.REGISTRY_FILES_LIST_TAB
        tpChangeSelectedTag.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.TABS_MANAGEMENT_TAB
        tpChangeSelectedRegistryFile.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.REGISTRY_FILES_MANAGEMENT_TAB

        lblSelectedRegistryTitle.UseCompatibleTextRendering = False
        lblSelectedRegistryTitle.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.SELECTED_TITLE
        lblSelectedTag.UseCompatibleTextRendering = False
        lblSelectedTag.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.SELECTED_TITLE
        gbSelectedTagProperties.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.SELECTED_TAG_PROPERTIES_TITLE
        gbSelectedRegLinkedTags.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.SELECTED_REG_LINKED_TAGS_TITLE

        clbSelectedRegistryTags.UseCompatibleTextRendering = False
        lblNameTitle.UseCompatibleTextRendering = False
        lblNameTitle.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.SELECTED_TAG_NAME_TITLE

    End Sub


    Private Sub DGVRecovery_CellContentClick(sender As Object, e As DataGridViewCellEventArgs)
        Try
            ' A click on the header row has RowIndex -1 and has no bound item.
            If e.RowIndex < 0 Then Exit Sub

            ' Only clicks in the button column start a rollback; clicks in the name column are
            ' ignored.
            If TypeOf dgvRecovery.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then
                Dim TargetRecoveryItem As IRFRegBatchExecutor.Recovery = TryCast(dgvRecovery.Rows(e.RowIndex).DataBoundItem, IRFRegBatchExecutor.Recovery)
                ' Deferred so the grid finishes handling the click before the modal confirmation
                ' opens.
                BeginInvoke(Sub()
                                Try
                                    If (MessageBox.Show($"{LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.RECOVERY_START_CONFIRMATION_MESSAGE, New Dictionary(Of String, String) From {{"TARGET_ITEM_STARTTIME", TargetRecoveryItem.StartTime.ToString()}})}", LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.RECOVERY_START_CONFIRMATION_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes) Then
                                        ' Sets the progress total to twice the number of recovery
                                        ' actions, so 4 actions give 8 steps.
                                        _Console.Reset(TargetRecoveryItem.RecoveryActions.Count * 2)
                                        Try
                                            IRFRegBatchExecutor.Rollback(TargetRecoveryItem)
                                        Finally
                                            ' Runs even when Rollback throws; the exception then
                                            ' reaches the catch below.
                                            _Console.Finish()
                                        End Try
                                    Else
                                        _Console.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.RECOVERY_START_MANUALLY_CANCELED, Color.Red)
                                    End If
                                Catch ex As Exception
                                    ' Needed because this lambda runs later, outside the outer
                                    ' Try.
                                    _Console.AddMessage(ex.Message, Color.Red)
                                End Try
                            End Sub)
            End If
        Catch ex As Exception
            _Console.AddMessage(ex.Message, Color.Red)
        End Try

    End Sub

    ''' <summary>
    ''' Reuses the current IRFInstance when the folder is unchanged, points the rollback folder at
    ''' the "Rollback" subfolder of the output path, then reloads tags, files and recovery history.
    ''' </summary>
    Public Sub Load()
        If (CurrentIRFInstance Is Nothing OrElse CurrentIRFInstance.OutputFolder <> OUTPUT_FOLDER_STORAGE_PATH) Then
            ' _ConsoleView is reached through the type name, so it is shared, and ExecuteImport
            ' also reports through it.
            IRFInstance._ConsoleView = _Console
            CurrentIRFInstance = New IRFInstance(OUTPUT_FOLDER_STORAGE_PATH)
        End If
        IRFRegBatchExecutor.RollbackOutputFolderPath = IO.Path.Combine(OUTPUT_FOLDER_STORAGE_PATH, "Rollback")

        LoadTags()
        LoadRegistryFiles()
        LoadRecoveryFiles()

    End Sub

    Private Sub LoadRecoveryFiles()
        ' Passes the bound list itself, so whatever the executor puts into it appears in
        ' dgvRecovery.
        IRFRegBatchExecutor.UpdateRecoveryHistory(RecoveryFiles)
    End Sub


    Public Sub CFG_OUTPUT_FOLDER_STORAGE_PATH_CHANGE(path As String)
        Try
            ' Setting the same path again does nothing and skips the reload.
            If (path <> OUTPUT_FOLDER_STORAGE_PATH) Then
                OUTPUT_FOLDER_STORAGE_PATH = path
                Load()
            End If
        Catch ex As Exception
            _Console.AddMessage(ex.Message, Color.Red)
        End Try
    End Sub


    ''' <summary>
    ''' Collects the file paths of the checked files, asks for confirmation, runs the batch and then
    ''' refreshes the recovery history so the new entry appears.
    ''' </summary>
    Public Sub ExecuteImport()
        Dim checkedItems = clbRegs.CheckedItems
        Dim targetFiles As New List(Of String)
        For Each tItem As IRFTarget In checkedItems
            If tItem IsNot Nothing Then targetFiles.Add(tItem.FilePath)
        Next
        ' Three progress steps per file; with 2 files the total is 6.
        IRFInstance._ConsoleView.Reset(targetFiles.Count * 3)

        ' One bullet line per file with folder and extension dropped, so "C:\Regs\Tweaks.reg"
        ' shows as "● Tweaks".
        Dim targetFilesText = String.Join(Environment.NewLine, targetFiles.Select(Function(f) $"● {IO.Path.GetFileNameWithoutExtension(f)}"))
        If (MessageBox.Show(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.EXECUTE_CONFIRMATION_MESSAGE, New Dictionary(Of String, String) From {
            {"FILES_COUNT", targetFiles.Count.ToString()},
            {"EXECUTE_FILES_NAME", targetFilesText}
        }), LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.EXECUTE_CONFIRMATION_TITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes) Then
            _Console.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.EXECUTE_CANCELED_TITLE, Color.Red)
            Exit Sub
        End If

        IRFInstance._ConsoleView.AddStep()

        IRFRegBatchExecutor.ExecuteBatch(targetFiles)

        LoadRecoveryFiles()
    End Sub

    Private Sub LoadRegistryFiles()
        Try
            ' The list is cleared before reading, so if ReadRegs throws it stays empty and the
            ' error is logged.
            RegistryFiles.Clear()
            Dim newRegs = CurrentIRFInstance.ReadRegs()
            For Each regInstance In newRegs
                ' Files with an already seen FilePath are skipped, so the first entry for each
                ' path wins.
                If (Not RegistryFiles.Any(Function(r) r.FilePath = regInstance.FilePath)) Then
                    RegistryFiles.Add(regInstance)
                End If
            Next
        Catch ex As Exception
            _Console.AddMessage(ex.Message, Color.Red)
        End Try
    End Sub

    Private Sub LoadTags()
        Try
            ' Read before Tags is cleared, so if ReadTags throws the tags already shown stay as
            ' they were.
            Dim sortedTags As List(Of IRFTag) = CurrentIRFInstance.ReadTags()
            Tags.Clear()
            For Each tagInstance In sortedTags
                ' Tags with an already seen ID are skipped.
                If Not Tags.Any(Function(tag) tag.ID = tagInstance.ID) Then
                    Tags.Add(tagInstance)
                End If
            Next
        Catch ex As Exception
            _Console.AddMessage(ex.Message, Color.Red)
        End Try
    End Sub


    Private Sub tbListSearch_TextChanged(sender As Object, e As EventArgs) Handles tbListSearch.TextChanged
        FilterMainRegList()
    End Sub

    ''' <summary>
    ''' Rebuilt from the checked items on every access, including each call inside the filter
    ''' predicate.
    ''' </summary>
    Private ReadOnly Property SelectedTagsIds As List(Of Guid)
        Get
            Dim cTags As New List(Of Guid)
            For Each tItem As IRFTag In clbTags.CheckedItems
                cTags.Add(tItem.ID)
            Next
            Return cTags
        End Get
    End Property

    Private Sub FilterMainRegList()
        ' The first call only installs the predicate; later calls run ApplyFilter. The predicate
        ' reads the search text and checked tags when it runs, so it never needs rebuilding.
        If (MainListData.CustomFilter Is Nothing) Then
            MainListData.CustomFilter = Function(f)
                                            Dim regFile = CType(f, IRFTarget)
                                            If regFile Is Nothing Then Return False

                                            Dim matchFileName = String.IsNullOrEmpty(tbListSearch.Text) OrElse GeneralsBase.DoesKeywordsMatchSearch(regFile.FileName, tbListSearch.Text)
                                            ' With no tag checked every file passes; otherwise a
                                            ' file passes if it links any checked tag, so with
                                            ' tags A and B checked, a file linked only to B
                                            ' passes.
                                            Dim matchTags = SelectedTagsIds.Count = 0 OrElse regFile.LinkedTags.Any(Function(t As Guid) SelectedTagsIds.Contains(t))

                                            ' A file is shown only when it matches both the search
                                            ' text and the tag filter.
                                            Return (matchFileName AndAlso matchTags)
                                        End Function
        Else
            MainListData.ApplyFilter()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sets the linked tag checkboxes to match the selected file; each SetItemChecked raises
    ''' ItemCheck, so clbSelectedRegistryTags_ItemCheck runs and writes the metadata again. With no
    ''' file selected the checks are left as they were.
    ''' </summary>
    Private Sub cbRegManagementRegTargets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbRegManagementRegTargets.SelectedIndexChanged
        Dim regInstance = CurrentSelectedReg
        Dim selections As New Dictionary(Of Integer, Boolean)
        If (regInstance IsNot Nothing) Then
            For Each tItem As IRFTag In clbSelectedRegistryTags.Items
                Dim selectedTag = regInstance.LinkedTags.Contains(tItem.ID)
                Dim tagIndex = clbSelectedRegistryTags.Items.IndexOf(tItem)
                ' TryAdd keeps the first entry if an index comes up twice.
                If (tagIndex >= 0) Then selections.TryAdd(tagIndex, selectedTag)
            Next
        End If

        For Each item As KeyValuePair(Of Integer, Boolean) In selections
            clbSelectedRegistryTags.SetItemChecked(item.Key, item.Value)
        Next
    End Sub

    ''' <summary>
    ''' Called with Nothing arguments after adding or removing a tag to refresh the name box from
    ''' the current selection.
    ''' </summary>
    Private Sub cbTagsManagementTagTarget_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTagsManagementTagTarget.SelectedIndexChanged
        Dim tagInstance = CurrentSelectedTag
        If tagInstance IsNot Nothing Then
            tbNameValue.Text = tagInstance.Name
        Else
            tbNameValue.Text = String.Empty
        End If
    End Sub

    Private Sub btnAddTag_Click(sender As Object, e As EventArgs) Handles btnAddTag.Click
        ' Saves the whole tag list right away, then refreshes the name box once the combo box has
        ' updated its selection.
        Dim tag As New IRFTag
        Tags.Add(tag)
        CurrentIRFInstance.SaveTags(Tags.ToList())
        BeginInvoke(Sub() cbTagsManagementTagTarget_SelectedIndexChanged(Nothing, Nothing))
    End Sub

    Private Sub btnRemoveTag_Click(sender As Object, e As EventArgs) Handles btnRemoveTag.Click
        Dim tag = CurrentSelectedTag
        If (tag IsNot Nothing) Then
            ' All three bound controls drop the tag when it leaves the list, and the saved list no
            ' longer contains it.
            Tags.Remove(tag)
            CurrentIRFInstance.SaveTags(Tags.ToList())
        End If
        BeginInvoke(Sub() cbTagsManagementTagTarget_SelectedIndexChanged(Nothing, Nothing))
    End Sub

    Private Sub tbNameValue_TextChanged(sender As Object, e As EventArgs) Handles tbNameValue.TextChanged
        ' The name comparison stops a save when the text was just filled from the selection in
        ' cbTagsManagementTagTarget_SelectedIndexChanged.
        If (CurrentSelectedTag IsNot Nothing) AndAlso CurrentSelectedTag.Name <> tbNameValue.Text Then
            CurrentSelectedTag.Name = tbNameValue.Text
            CurrentIRFInstance.SaveTags(Tags.ToList())
            ' Repaints the combo box so it shows the new name.
            cbTagsManagementTagTarget.Update()
        End If
    End Sub


    Private Sub clbTags_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbTags.ItemCheck
        ' ItemCheck fires before the check state changes, so filtering is deferred until
        ' CheckedItems holds the new state.
        BeginInvoke(Sub() FilterMainRegList())
    End Sub

    ''' <summary>
    ''' Uses e.NewValue because the item's check state has not changed yet, then writes the file's
    ''' metadata on every change.
    ''' </summary>
    Private Sub clbSelectedRegistryTags_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbSelectedRegistryTags.ItemCheck
        Dim regInstance = CurrentSelectedReg
        If regInstance IsNot Nothing Then
            Dim targetTagItem As IRFTag = TryCast(clbSelectedRegistryTags.Items(e.Index), IRFTag)
            If (targetTagItem IsNot Nothing) Then
                ' Only Unchecked removes the link; Checked and Indeterminate both add it, and an
                ' ID already linked is not added twice.
                If e.NewValue = CheckState.Unchecked Then
                    regInstance.LinkedTags.Remove(targetTagItem.ID)
                Else
                    If (Not regInstance.LinkedTags.Contains(targetTagItem.ID)) Then
                        regInstance.LinkedTags.Add(targetTagItem.ID)
                    End If
                End If
                IRFRegMetadata.WriteMetadata(regInstance.FilePath, regInstance)
            End If
        End If
    End Sub


End Class
