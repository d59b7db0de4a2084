' Shows a computed stock box's dimensions and weights in a dialog. The caller fills the text boxes
' through ShowResults, the Load handler sets localized captions, and the add button has the stored
' lastBox write its custom properties. The caller must set lastBox before that button is clicked.
Imports SybeTia.CCLib.Helpers
Imports System.Windows.Forms

Public Class FrmStockBoxResults

    ''' <summary>
    ''' Box the add button acts on; nothing in this form assigns it.
    ''' </summary>
    Public lastBox As BoxProperties

    Public Sub ShowResults(ByVal Length As Single, ByVal Width As Single, ByVal Height As Single, ByVal Weight As Single, ByVal Mass As Single)

        ' Dimensions appear as length, height, width, not in parameter order.
        txDims.Text = Length & " x " & Height & " x " & Width

        ' Values under one kilogram switch to grams, e.g. 0.25 shows as 250 g while 1.5 stays 1.5
        ' Kg.
        If Weight >= 1 Then
            txBlockWeight.Text = Weight.ToString & " Kg"
        Else
            txBlockWeight.Text = (Weight * 1000).ToString & " g"
        End If

        If Mass >= 1 Then
            txFinalWeight.Text = Mass.ToString & " Kg"
        Else
            txFinalWeight.Text = (Mass * 1000).ToString & " g"
        End If


    End Sub

    Private Sub GroupBox3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbRealWeight.Enter

    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbBlockWeight.Enter

    End Sub


    Private Sub gbDims_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbDims.Enter

    End Sub

    Private Sub FrmStockBoxResults_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gbDims.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.StockBox.XYZ_DIMENSIONS_TITLE
        gbRealWeight.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.StockBox.REAL_WEIGHT_TITLE
        gbBlockWeight.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.StockBox.BLOCK_WEIGHT_TITLE

        btnAddToProperties.Text = LocalesManager.CurrentLocale.SECTIONS.TOOLS.StockBox.ADD_TO_PROPERTIES_TITLE

        ' False draws the caption with GDI TextRenderer instead of GDI+.
        btnAddToProperties.UseCompatibleTextRendering = False
    End Sub

    Private Sub cbSetProperties_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddToProperties.Click

        lastBox.SetCustomProperties()

    End Sub

    Private Sub FlowLayoutPanel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FlowLayoutPanel1.Paint

    End Sub
End Class
