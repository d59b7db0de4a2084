' Wraps SolidWorks drawing sheets and views in simple measurement objects that describe the usable
' sheet area and view sizes. PVGSheet reads the paper size and sheet dimensions, and takes its
' margins either from the sheet's zone margins or from the caller. It then derives a PVGSheetZone
' for the area inside those margins. PVGSheetView measures a drawing view's outline with a small
' padding and can turn a wide view a quarter-turn. All lengths are in the units the API returns.
Imports SybeTia.CLib
Imports SybeTia.CLib.Models
Imports SybeTia.CCLib
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public Class PVGSheet

    Property Height As Double
    Property Width As Double
    Property Margins As PVGSheetMargin
    Property SheetSize As swDwgPaperSizes_e
    Property ZoneSize As PVGSheetZone
    Property SwSheet As Sheet

    Sub New(ByRef swSheet As Sheet)
        ' GetSize fills Width and Height through its ByRef arguments and returns the paper-size
        ' enum. Width, Height and Margins must all be set before PVGSheetZone is built, because
        ' its constructor reads them.
        SheetSize = swSheet.GetSize(Width, Height)
        Me.SwSheet = swSheet
        Margins = New PVGSheetMargin(swSheet)
        ZoneSize = New PVGSheetZone(Me)
    End Sub

    Sub New(ByRef swSheet As Sheet, Margins As PVGSheetMargin)
        SheetSize = swSheet.GetSize(Width, Height)
        Me.SwSheet = swSheet
        Me.Margins = Margins
        ZoneSize = New PVGSheetZone(Me)
    End Sub

End Class

Public Class PVGSheetMargin
    Property Top As Double
    Property Bottom As Double
    Property Left As Double
    Property Right As Double

    Sub New(Top As Double, Bottom As Double, Left As Double, Right As Double)
        Me.Top = Top
        Me.Bottom = Bottom
        Me.Left = Left
        Me.Right = Right
    End Sub

    Sub New(ByRef swSheet As Sheet)
        Top = swSheet.GetZoneMargin([swSheetMarginLocation_e].[swSheetMarginTop])
        Bottom = swSheet.GetZoneMargin([swSheetMarginLocation_e].[swSheetMarginBottom])
        Left = swSheet.GetZoneMargin([swSheetMarginLocation_e].[swSheetMarginLeft])
        Right = swSheet.GetZoneMargin([swSheetMarginLocation_e].[swSheetMarginRight])
    End Sub

End Class

Public Class PVGSheetView
    Property Height As Double
    Property Width As Double
    Property View As View

    ''' <summary>
    ''' This value is shared by all instances, so changing it affects every later measurement; it is
    ''' added once to the width and once to the height.
    ''' </summary>
    Shared Property ADDED_MARGIN_PADDING As Double = 0.005

    Sub New(ByRef swView As View, Optional RotateIfNeeded As Boolean = False)
        View = swView
        updateSize()
        If RotateIfNeeded Then
            ' Example: an outline of (0, 0, 0.2, 0.1) gives Width 0.205 and Height 0.105, so the
            ' view is set to a quarter-turn and measured again. The angle is assigned outright,
            ' not added to the current one.
            If Height < Width Then
                swView.Angle = Math.PI / 2
                updateSize()
            End If
        End If
    End Sub

    Private Sub updateSize()
        Dim box As Double() = View.GetOutline()
        ' The four outline values are read as x-min, y-min, x-max, y-max.
        If box.Length <> 4 Then Throw New Exception("Error getting view bounding box")
        Height = box(3) - box(1) + PVGSheetView.ADDED_MARGIN_PADDING
        Width = box(2) - box(0) + PVGSheetView.ADDED_MARGIN_PADDING
    End Sub

End Class

Public Class PVGSheetZone

    Property TopLeftPosition As MCVector
    Property BottomRightPosition As MCVector
    Property TopRightPosition As MCVector
    Property BottomLeftPosition As MCVector
    Property Height As Double
    Property Width As Double

    ''' <summary>
    ''' Example: a 0.42 by 0.297 sheet with 0.01 margins on every side gives TopLeft (0.01, 0.287),
    ''' BottomRight (0.41, 0.01), Width 0.4 and Height 0.277.
    ''' </summary>
    Sub New(ByRef sheetObj As PVGSheet)

        Me.TopLeftPosition = New MCVector(sheetObj.Margins.Left, sheetObj.Height - sheetObj.Margins.Top)
        Me.TopRightPosition = New MCVector(sheetObj.Width - sheetObj.Margins.Right, sheetObj.Height - sheetObj.Margins.Top)
        Me.BottomLeftPosition = New MCVector(sheetObj.Margins.Left, sheetObj.Margins.Bottom)
        Me.BottomRightPosition = New MCVector(sheetObj.Width - sheetObj.Margins.Right, sheetObj.Margins.Bottom)

        Me.Height = TopLeftPosition.Y - BottomLeftPosition.Y
        Me.Width = TopRightPosition.X - TopLeftPosition.X

    End Sub

End Class
