' A user control that lets the user pick one drawing dimension numbering action with radio buttons
' and writes that choice to the main instance's SelectedAction. The constructor sets the captions
' from the current locale. Load must then hand over the main instance and the console. Each radio
' button's CheckedChanged handler maps its button to one DDNAction_e value. Until Load has run,
' the handlers do nothing.
Imports System.ComponentModel
Imports SybeTia.CCLib
Imports Newtonsoft.Json
Imports SolidWorks.Interop.sldworks

Friend Class ucDrawingDimensionsNumbering

    ''' <summary>
    ''' Taken from the main instance's swApp during Load.
    ''' </summary>
    Private swApp As SldWorks
    Private _ConsoleView As MCEProgressConsole
    ''' <summary>
    ''' Stays Nothing until Load runs; every CheckedChanged handler tests it before writing
    ''' SelectedAction.
    ''' </summary>
    Private _maininstance As DrawingDimensionsNumbering

    ''' <summary>
    ''' Captions are read from LocalesManager.CurrentLocale once, here, so they keep the locale
    ''' active at construction. Setting UseCompatibleTextRendering to False draws them with GDI text
    ''' rendering.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        rbClearCurrentSheet.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.CLEAR_CURRENT_SHEET_NUMBERING_BUTTON_TITLE
        rbClearCurrentSheet.UseCompatibleTextRendering = False
        rbClearAllSheets.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.CLEAR_ALL_SHEETS_NUMBERING_BUTTON_TITLE
        rbClearAllSheets.UseCompatibleTextRendering = False
        rbClearSelectedView.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.CLEAR_SELECTED_VIEW_NUMBERING_BUTTON_TITLE
        rbClearSelectedView.UseCompatibleTextRendering = False
        rbClearSelectedDimensions.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.CLEAR_SELECTED_DIMENSIONS_BUTTON_TITLE
        rbClearSelectedDimensions.UseCompatibleTextRendering = False
        rbApplyNumberingForSelectedDD.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.APPLY_NUMBERING_FOR_SELECTED_DISPLAY_DIMENSIONS_TITLE
        rbApplyNumberingForSelectedDD.UseCompatibleTextRendering = False
        rbApplyNumberingToAll.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.APPLY_NUMBERING_FOR_ALL_DISPLAY_DIMENSIONS_TITLE
        rbApplyNumberingToAll.UseCompatibleTextRendering = False
        rbApplyNumberingToAllInSelectedView.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.DrawingDimensionsNumbering.APPLY_NUMBERING_TO_ALL_IN_SELECTED_VIEW_TITLE
        rbApplyNumberingToAllInSelectedView.UseCompatibleTextRendering = False
        gbActions.Text = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.TOOLS.ACTION_TITLE
        gbActions.UseCompatibleTextRendering = False
    End Sub
    ''' <summary>
    ''' Call this after construction and before the user picks an action. ConsoleView is ByRef, but
    ''' only the reference it holds is stored.
    ''' </summary>
    Public Sub Load(ByRef ConsoleView As MCEProgressConsole, mInstance As DrawingDimensionsNumbering)
        swApp = mInstance.swApp
        _maininstance = mInstance
        _ConsoleView = ConsoleView
    End Sub

    Private Sub FlowLayoutPanel1_Paint(sender As Object, e As PaintEventArgs)

    End Sub


    ''' <summary>
    ''' Changing the selection raises CheckedChanged on both the button being cleared and the one
    ''' being checked. The Checked test lets only the newly checked button write. For example,
    ''' moving from ClearAllSheets to ApplyNumberingToAll leaves ApplyNumberingToAll as
    ''' SelectedAction.
    ''' </summary>
    Private Sub rbApplyNumberingToAll_CheckedChanged(sender As Object, e As EventArgs) Handles rbApplyNumberingToAll.CheckedChanged
        ' A check change before Load is ignored, including one raised while InitializeComponent
        ' runs. SelectedAction then keeps whatever value the main instance already had.
        If Not _maininstance Is Nothing Then
            If rbApplyNumberingToAll.Checked Then
                _maininstance.SelectedAction = ViewObjectHelper.DDNAction_e.ApplyNumberingToAll
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the handler above, mapping this button to ClearCurrentSheet.
    ''' </summary>
    Private Sub rbClearCurrentSheet_CheckedChanged(sender As Object, e As EventArgs) Handles rbClearCurrentSheet.CheckedChanged
        If Not _maininstance Is Nothing Then
            If rbClearCurrentSheet.Checked Then
                _maininstance.SelectedAction = ViewObjectHelper.DDNAction_e.ClearCurrentSheet
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps to ApplyNumberingForSelectedDisplayDimensions when this button becomes checked.
    ''' </summary>
    Private Sub rbApplyNumberingForSelectedDD_CheckedChanged(sender As Object, e As EventArgs) Handles rbApplyNumberingForSelectedDD.CheckedChanged
        If Not _maininstance Is Nothing Then
            If rbApplyNumberingForSelectedDD.Checked Then
                _maininstance.SelectedAction = ViewObjectHelper.DDNAction_e.ApplyNumberingForSelectedDisplayDimensions
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps to ClearAllSheets when this button becomes checked.
    ''' </summary>
    Private Sub rbClearAllSheets_CheckedChanged(sender As Object, e As EventArgs) Handles rbClearAllSheets.CheckedChanged
        If Not _maininstance Is Nothing Then
            If rbClearAllSheets.Checked Then
                _maininstance.SelectedAction = ViewObjectHelper.DDNAction_e.ClearAllSheets
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps to ApplyNumberingToAllInSelectedView when this button becomes checked.
    ''' </summary>
    Private Sub rbApplyNumberingToAllInSelectedView_CheckedChanged(sender As Object, e As EventArgs) Handles rbApplyNumberingToAllInSelectedView.CheckedChanged
        If Not _maininstance Is Nothing Then
            If rbApplyNumberingToAllInSelectedView.Checked Then
                _maininstance.SelectedAction = ViewObjectHelper.DDNAction_e.ApplyNumberingToAllInSelectedView
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps to ClearSelectedView when this button becomes checked.
    ''' </summary>
    Private Sub rbClearSelectedView_CheckedChanged(sender As Object, e As EventArgs) Handles rbClearSelectedView.CheckedChanged
        If Not _maininstance Is Nothing Then
            If rbClearSelectedView.Checked Then
                _maininstance.SelectedAction = ViewObjectHelper.DDNAction_e.ClearSelectedView
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps to ClearSelectedDimensions when this button becomes checked.
    ''' </summary>
    Private Sub rbClearSelectedDimensions_CheckedChanged(sender As Object, e As EventArgs) Handles rbClearSelectedDimensions.CheckedChanged
        If Not _maininstance Is Nothing Then
            If rbClearSelectedDimensions.Checked Then
                _maininstance.SelectedAction = ViewObjectHelper.DDNAction_e.ClearSelectedDimensions
            End If
        End If
    End Sub

    Private Sub gbActions_Enter(sender As Object, e As EventArgs) Handles gbActions.Enter

    End Sub
End Class
