' Holds the per-dimension and per-part routines that the mid-tolerance tool calls: logging a
' dimension's value and tolerances, shifting a dimension to the centre of its tolerance band, and
' reporting mass properties. GetDimFactor and GetDimString pair a display scale with a unit
' suffix, so logged numbers read in millimetres or degrees. Dimension values are read and written
' for the current configuration only.
Imports SybeTia.CCLib
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Module SDTMTFunctions

    ''' <summary>
    ''' Converts system values for display: linear (type 1) is scaled as metres to mm, angular (type 2) as radians to
    ''' degrees; any other type returns 0, so its logged values print as 0.
    ''' </summary>
    Function GetDimFactor(swApp As SldWorks, swModel As ModelDoc2, swDim As Dimension) As Double
        Select Case swDim.GetType
            Case swDimensionParamType_e.swDimensionParamTypeDoubleLinear
                Return 1000
            Case swDimensionParamType_e.swDimensionParamTypeDoubleAngular
                Return (180 / Math.PI)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Uses the same type cases as GetDimFactor, so each suffix matches the scale applied to the
    ''' number before it.
    ''' </summary>
    Function GetDimString(swApp As SldWorks, swModel As ModelDoc2, swDim As Dimension) As String
        Select Case swDim.GetType
            Case swDimensionParamType_e.swDimensionParamTypeDoubleLinear
                Return " mm"
            Case swDimensionParamType_e.swDimensionParamTypeDoubleAngular
                Return " deg"
            Case Else
                Return " undefined"
        End Select
    End Function

    Public Sub SetDimensionToMidTolerance(_ConsoleView As MCEProgressConsole, swApp As SldWorks, swModel As ModelDoc2, swDim As Dimension)
        ' Only dimensions whose DrivenState is 2 and that are not read-only are changed. VB
        ' applies Not to the comparison before evaluating Or.
        If Not 2 = swDim.DrivenState Or swDim.ReadOnly Then
            'nothing to do here
            Exit Sub
        End If
        If swDim.Tolerance.Type = 0 Then Exit Sub
        ' Tolerance types 0, 4, 5 and 6 are left untouched; only the remaining types reach the
        ' value shift.
        If 5 = swDim.Tolerance.Type Or 6 = swDim.Tolerance.Type Or 4 = swDim.Tolerance.Type Then Exit Sub
        Dim tolVals = swDim.GetToleranceValues
        If Not tolVals Is Nothing Then
            Dim dFactor As Double = GetDimFactor(swApp, swModel, swDim)
            Dim dString As String = GetDimString(swApp, swModel, swDim)
            Dim oldval As Double = swDim.GetSystemValue3(CInt(swInConfigurationOpts_e.swThisConfiguration), "")(0)
            ' Shifts the value by the mean of the two tolerance values. For example, a value of
            ' 0.010 m with tolerances -0.0001 and 0.0003 becomes 0.0101 m and is logged as 10.1
            ' mm.
            Dim newVal As Double = oldval + (tolVals(0) + tolVals(1)) / 2
            _ConsoleView.AddMessage("    -->")
            _ConsoleView.AddMessage("      Old Value    = " & oldval * dFactor & dString)
            _ConsoleView.AddMessage("      New Value    = " & newVal * dFactor & dString)
            Dim SetSuccess As Long = swDim.SetSystemValue3(newVal, CInt(swInConfigurationOpts_e.swThisConfiguration), Nothing)
            ' Clearing the tolerance after the shift leaves the centred value as a plain
            ' dimension.
            swDim.SetToleranceType(swTolType_e.swTolNONE)
        End If
    End Sub

    Public Sub ProcessDimension(_ConsoleView As MCEProgressConsole, swApp As SldWorks, swModel As ModelDoc2, swDim As Dimension)
        Dim dFactor As Double
        Dim dString As String
        Dim myMax As Double = 0, myMin As Double = 0
        Dim sysVals As Double() = swDim.GetSystemValue3(CInt(swInConfigurationOpts_e.swThisConfiguration), "")
        Dim sysVal As Double = 0
        ' An empty value array is reported in red, and the dimension is skipped without logging
        ' its tolerances.
        If sysVals.Length > 0 Then
            sysVal = sysVals(0)
        Else
            _ConsoleView.AddMessage("      No System Value", Color.Red)
            Exit Sub
        End If
        dFactor = GetDimFactor(swApp, swModel, swDim)
        dString = GetDimString(swApp, swModel, swDim)
        _ConsoleView.AddMessage("    " & swDim.FullName)
        _ConsoleView.AddMessage("      Value        = " & sysVal * dFactor & dString)
        _ConsoleView.AddMessage("      Driven       = " & swDim.DrivenState)
        _ConsoleView.AddMessage("      ReadOnly     = " & swDim.ReadOnly)
        ' GetMaxValue2 and GetMinValue2 write into their ByRef arguments, which start at 0 before
        ' the calls.
        swDim.Tolerance.GetMaxValue2(myMax)
        swDim.Tolerance.GetMinValue2(myMin)
        _ConsoleView.AddMessage("      TolType      = " & swDim.Tolerance.Type)
        _ConsoleView.AddMessage("      FitType      = " & swDim.Tolerance.GetHoleFitValue)
        _ConsoleView.AddMessage("      MaxTol       = " & myMax * dFactor & dString)
        _ConsoleView.AddMessage("      MinTol       = " & myMin * dFactor & dString)
    End Sub

    Public Sub ProcessMassProps(_ConsoleView As MCEProgressConsole, swApp As SldWorks, swModel As ModelDoc2)
        Dim swMass As MassProperty2
        swMass = swModel.Extension.CreateMassProperty2()
        ' Converts kilograms to grams, square and cubic metres to mm^2 and mm^3, and the centre of
        ' mass from metres to mm; density is printed as returned.
        _ConsoleView.AddMessage("    Mass             = " & swMass.Mass * 1000 & " g")
        _ConsoleView.AddMessage("    Surface Area     = " & swMass.SurfaceArea * 1000 ^ 2 & " mm^2")
        _ConsoleView.AddMessage("    Volume           = " & swMass.Volume * 1000 ^ 3 & " mm^3")
        _ConsoleView.AddMessage("    Density          = " & swMass.Density & " kg/m^3")
        _ConsoleView.AddMessage("    CenterOfMass     = (" &
                                 swMass.CenterOfMass(0) * 1000 & ", " &
                                 swMass.CenterOfMass(1) * 1000 & ", " &
                                 swMass.CenterOfMass(2) * 1000 & ") mm")
    End Sub

End Module
