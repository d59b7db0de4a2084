' Models a tree of hole categories where each category holds its own holes plus child categories.
' Every recursive operation handles the category's own holes first and then descends into the
' children in list order. Holes carries the System.Text.Json ignore attribute, so serialized
' output keeps ids, colours, titles, hole types and nesting but drops hole membership.
Imports System.Text.Json.Serialization
Imports System.Xml.Serialization
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks

Public Class Category
    Public Property Id As String = Guid.NewGuid.ToString
    Public Property Color As Color = Color.Transparent
    Public Property Title As String = "Undefined"

    Public Property associatedTypes As New List(Of swWzdHoleTypes_e)
    <JsonIgnore>
    Public Property Holes As New List(Of Hole)
    Public Property Categories As New List(Of Category)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns a new flattened list: own holes first, then each child's subtree in order. A hole
    ''' placed under two categories appears twice.
    ''' </summary>
    Public Function GetHoles() As List(Of Hole)
        Dim computedList As New List(Of Hole)
        For Each hole In Holes
            computedList.Add(hole)
        Next

        For Each child As Category In Categories
            For Each hole In child.GetHoles
                computedList.Add(hole)
            Next
        Next

        Return computedList
    End Function
    Public Sub SetHoles(ByVal list As List(Of Hole))
        ' Stores the caller's list reference without copying it, so later edits to that list show
        ' up here.
        Holes = list
    End Sub
    Public Sub SelectAll()
        For Each hole As Hole In Holes
            hole.SelectHole()
        Next

        For Each category As Category In Categories
            category.SelectAll()
        Next
    End Sub
    ''' <summary>
    ''' Gives this category, its holes and every descendant category and hole the same colour.
    ''' </summary>
    Public Sub SetCategoryAndAllChildsColor(color As Color)
        SetCategoryColor(color)
        For Each hole As Hole In Holes
            hole.SetColor(color)
        Next
        For Each cat As Category In Categories
            cat.SetCategoryAndAllChildsColor(color)
        Next
    End Sub
    Public Sub SetCategoryColor(color As Color)
        Me.Color = color
    End Sub

End Class
