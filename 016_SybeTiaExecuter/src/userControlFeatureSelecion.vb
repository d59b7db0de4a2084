' A user control for choosing feature kinds through checkboxes. It keeps SelectSum equal to the
' sum of the integer Tags of every checked box in flpFeatureSelections. Load sets the localized
' labels, resets the state and then checks every box. Each box that changes state raises its
' CheckedChanged handler, which calls OptionSum to recount from scratch and set OKFlag. Callers
' read SelectSum together with OKFlag.
Imports SybeTia.CCLib.Helpers

Public Class userControlFeatureSelecion

    ''' <summary>
    ''' Set True by every completed OptionSum. Set False on load and by ButtonCancel_Click.
    ''' </summary>
    Public OKFlag As Boolean
    ''' <summary>
    ''' Running total of the Tag values of the checked boxes. It is rebuilt whole on each recount,
    ''' never adjusted incrementally.
    ''' </summary>
    Public SelectSum As Long

    Private Sub formFeatureSelecion_Load(sender As Object, e As EventArgs) Handles Me.Load
        CheckBox2DSketches.UseCompatibleTextRendering = False
        CheckBox3DSketches.UseCompatibleTextRendering = False
        CheckBoxAxes.UseCompatibleTextRendering = False
        CheckBoxCompositeCurve.UseCompatibleTextRendering = False
        CheckBoxCoordinateSystem.UseCompatibleTextRendering = False
        CheckBoxCurveThruPoints.UseCompatibleTextRendering = False
        CheckBoxHelixSpiral.UseCompatibleTextRendering = False
        CheckBoxOrigins.UseCompatibleTextRendering = False
        CheckBoxPlanes.UseCompatibleTextRendering = False
        CheckBoxPoints.UseCompatibleTextRendering = False

        buttonSelectAll.UseCompatibleTextRendering = False
        buttonDeselectAll.UseCompatibleTextRendering = False

        buttonDeselectAll.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SHORTCUTS_UNSELECT_ALL_TITLE
        buttonSelectAll.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SHORTCUTS_SELECT_ALL_TITLE

        CheckBoxPlanes.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SELECT_PLANES_TITLE
        CheckBox3DSketches.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SELECT_3D_SKETCHES_TITLE
        CheckBox2DSketches.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SELECT_2D_SKETCHES_TITLE
        CheckBoxAxes.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SELECT_AXES_TITLE
        CheckBoxCompositeCurve.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SELECT_COMPOSITE_CURVE_TITLE
        CheckBoxCoordinateSystem.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SELECT_COORDINATE_SYSTEM_TITLE
        CheckBoxCurveThruPoints.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SELECT_CURVE_THRU_POINTS_TITLE
        CheckBoxHelixSpiral.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SELECT_HELIX_SPIRAL_TITLE
        CheckBoxOrigins.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SELECT_ORIGINS_TITLE
        CheckBoxPoints.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.BlankDatums.SELECT_POINTS_TITLE

        ' Reset before the select-all call below. That call fires CheckedChanged for each box it
        ' changes, so OKFlag normally ends True and SelectSum ends as the sum of all Tags.
        OKFlag = False
        SelectSum = 0

        ' The handler ignores its arguments, so Nothing is passed for both.
        buttonSelectAll_Click(Nothing, Nothing)
    End Sub

    Private Sub OptionSum()

        ' A Tag that fails to parse skips only its own addition. That box adds nothing and the
        ' loop continues.
        On Error Resume Next
        Dim Sum As Long
        ' Counts every checkbox placed in the panel, not only the ten with handlers here.
        For Each ctl As CheckBox In flpFeatureSelections.Controls
            If ctl IsNot Nothing And ctl.Checked Then
                ' Tag is an Object, so it is converted to a string for parsing. For example,
                ' checked boxes tagged "1", "2" and "8" give Sum = 11.
                Sum += Integer.Parse(ctl.Tag)
            End If
        Next
        ' Assigned only after the full loop, so readers never see a partial total.
        SelectSum = Sum
        OKFlag = True

    End Sub

    ''' <summary>
    ''' Only clears OKFlag. SelectSum keeps its last computed value.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs)
        OKFlag = False
    End Sub

    Private Sub buttonDeselectAll_Click(sender As Object, e As EventArgs) Handles buttonDeselectAll.Click

        On Error Resume Next
        ' Unchecking raises CheckedChanged for each box that was checked, so OptionSum reruns and
        ' SelectSum ends at 0.
        For Each ctl As CheckBox In flpFeatureSelections.Controls
            If ctl IsNot Nothing Then
                ctl.Checked = False
            End If
        Next

    End Sub

    Private Sub buttonSelectAll_Click(sender As Object, e As EventArgs) Handles buttonSelectAll.Click

        On Error Resume Next
        ' Checking raises CheckedChanged only for boxes that were unchecked. Boxes already checked
        ' cause no recount.
        For Each ctl As CheckBox In flpFeatureSelections.Controls
            If ctl IsNot Nothing Then
                ctl.Checked = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Each of these handlers only delegates to OptionSum. A select-all or deselect-all therefore
    ''' triggers one recount per box that changes state.
    ''' </summary>
    Private Sub CheckBoxOrigins_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOrigins.CheckedChanged
        OptionSum()
    End Sub

    Private Sub CheckBoxPlanes_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPlanes.CheckedChanged
        OptionSum()
    End Sub

    Private Sub CheckBoxAxes_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAxes.CheckedChanged
        OptionSum()
    End Sub

    Private Sub CheckBoxPoints_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPoints.CheckedChanged
        OptionSum()
    End Sub

    Private Sub CheckBoxCoordinateSystem_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxCoordinateSystem.CheckedChanged
        OptionSum()
    End Sub

    Private Sub CheckBox2DSketches_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2DSketches.CheckedChanged
        OptionSum()
    End Sub

    Private Sub CheckBox3DSketches_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3DSketches.CheckedChanged
        OptionSum()
    End Sub

    Private Sub CheckBoxCurveThruPoints_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxCurveThruPoints.CheckedChanged
        OptionSum()
    End Sub

    Private Sub CheckBoxCompositeCurve_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxCompositeCurve.CheckedChanged
        OptionSum()
    End Sub

    Private Sub CheckBoxHelixSpiral_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxHelixSpiral.CheckedChanged
        OptionSum()
    End Sub
End Class
