' Wraps one SolidWorks feature as a paintable hole for Newtonsoft.Json serialization. The live
' feature and face property value are excluded from the JSON; only the name, id, type, colour and
' numeric fields are written. Both selection methods call Select2 with append set to True, so each
' call adds to the current selection instead of replacing it.
Imports Newtonsoft.Json
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks

Public Class Hole
    <JsonIgnore>
    Public Property ObjData As Feature
    <JsonIgnore>
    Public Property vFaceProp As Object
    Public Property FeatureNameForSelecion As String
    Public Property Id As String = Guid.NewGuid.ToString
    Public Property Title As String
    Public Property Type As swWzdHoleTypes_e
    Public Property Color As Color = Color.Transparent
    Public Property Tolerance As Double = 0
    Public Property Diameter As Double = 0

    ''' <summary>
    ''' Leaves ObjData Nothing. The selection methods dereference it, so they need an instance built
    ''' from a feature.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The hole of a hole-wizard feature, keyed by the feature's selection name; its type and
    ''' diameter come from the wizard data and the colour values are those of its faces.
    ''' </summary>
    Public Sub New(feature As Feature, materialPropertyValues As Object)
        ObjData = feature
        vFaceProp = materialPropertyValues
        ' The "FACE" selection name is stored as a string, so a hole read back from JSON keeps the
        ' identifier even without the live feature.
        FeatureNameForSelecion = feature.GetNameForSelection("FACE")
        Title = feature.Name
        ' TryCast yields Nothing for definitions that are not hole-wizard data. Type and Diameter
        ' then keep their defaults of 0.
        Dim holeData = TryCast(feature.GetDefinition, WizardHoleFeatureData2)
        If holeData IsNot Nothing Then
            Type = holeData.Type
            Diameter = holeData.HoleDiameter
        End If
    End Sub
    Public Sub SetColor(Color As Color)
        Me.Color = Color
    End Sub
    Public Sub SelectHole()
        ObjData.Select2(True, 0)
    End Sub
    ''' <summary>
    ''' Appends the feature's own faces and then the faces it affects. Either COM array may come
    ''' back Nothing and is then skipped.
    ''' </summary>
    Public Sub SelectHoleFaces()
        Dim pvFace As Object = ObjData.GetFaces()

        If Not pvFace Is Nothing Then
            For i As Integer = 0 To UBound(pvFace)
                ' Each late-bound element is treated as Face2 and then cast to Entity, which is
                ' where Select2 is called.
                Dim swFace As Face2 = pvFace(i)
                CType(swFace, Entity).Select2(True, 0)
            Next
        End If

        pvFace = ObjData.GetAffectedFaces

        If Not pvFace Is Nothing Then
            For i As Integer = 0 To UBound(pvFace)
                Dim swFace As Face2 = pvFace(i)
                CType(swFace, Entity).Select2(True, 0)
            Next
        End If
    End Sub

    Public Sub PaintHole(swModel As ModelDoc2)
    End Sub
    Public Sub selectFacesFromBody()
    End Sub
End Class
