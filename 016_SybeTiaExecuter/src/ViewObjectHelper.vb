Public Module ViewObjectHelper
    Public Class ViewObj
        Public Shared ReadOnly CUSTOM_PROPERTY_PREFIX_NAME As String = "MCDDN_"

        Public ReadOnly Property CustomPropertyName As String
            Get
                ' ViewName "Drawing View1" gives "MCDDN_Drawing View1".
                Return $"{CUSTOM_PROPERTY_PREFIX_NAME}{ViewName}"
            End Get
        End Property

        Public Property ViewName As String
        Public Property Code As New ViewObjCode()
        Public Property Position As New CLib.Models.MCVector
        Public Property HasPriority As Boolean
    End Class

    Public Enum Direction_e
        LeftToRight
        LeftToRight_TopToBottom
        TopToBottom
        ClockWise
        CounterClockWise
    End Enum

    Public Enum CodeFormat_e
        NumericStep ' e.g., 1, 2, 3
        AlphaGroup ' e.g., A, B, C
    End Enum

    Public Class ViewObjCode
        Public Property Group As Integer
        Public Property Position As Integer
        Public Property LastExecutedCodeFormat As CodeFormat_e = CodeFormat_e.NumericStep

        Public Sub New()
        End Sub

        Public Sub New(Group As Integer, Position As Integer)
            Me.Group = Group : Me.Position = Position
        End Sub

        ' Get the formatted string representation of the ViewObjCode
        Public Function ToFormatted(Optional codeFormat As CodeFormat_e? = Nothing) As String
            ' Only a call without a format falls back to LastExecutedCodeFormat.
            If codeFormat Is Nothing Then codeFormat = LastExecutedCodeFormat
            Select Case codeFormat
                Case CodeFormat_e.NumericStep
                    ' Group 2, Position 5 gives "N.205". PadLeft never truncates, so Position 123
                    ' gives "N.2123".
                    Return $"N.{Group}{Me.Position.ToString.PadLeft(2, "0"c)}"
                Case CodeFormat_e.AlphaGroup
                    Return $"N.{Group}{CLib.Helpers.ValueFormatterHelper.IntToLetters(Me.Position)}"
                Case Else
                    Return $"N.{Group}{Me.Position}"
            End Select
        End Function

        ' Parse a formatted string back into a ViewObjCode object
        Public Shared Function ParseFormatted(formatted As String) As ViewObjCode
            If String.IsNullOrEmpty(formatted) OrElse Not formatted.StartsWith("N.") Then _
                Throw New ArgumentException("Invalid format. Must start with 'N.'")

            Dim core As String = formatted.Substring(2)
            Dim groupStr As String = ""
            Dim positionStr As String = ""

            ' The length check guarantees at least one position character, which keeps the All
            ' checks below from passing on an empty string.
            If core.Length < 2 OrElse Not Char.IsDigit(core(0)) Then _
                Throw New ArgumentException("Invalid format: missing group.")

            ' Only one character is read as the group, so a code parses back to its group only for
            ' groups 0 to 9.
            groupStr = CStr(core(0))
            positionStr = core.Substring(1)

            Dim groupNum = Integer.Parse(groupStr)

            Dim posNum As Integer
            ' Letters and digits can't be mixed. "N.3AB" takes the letter path, while "N.3A1"
            ' throws.
            If positionStr.All(Function(c) Char.IsLetter(c)) Then
                posNum = CLib.Helpers.ValueFormatterHelper.LettersToInt(positionStr)
            ElseIf positionStr.All(Function(c) Char.IsDigit(c)) Then
                ' A digit run too long for Integer makes Integer.Parse throw OverflowException.
                posNum = Integer.Parse(positionStr)
            Else
                Throw New ArgumentException("Invalid position format.")
            End If

            Return New ViewObjCode(groupNum, posNum)
        End Function
    End Class

    Public Enum DDNAction_e
        ApplyNumberingToAll
        ApplyNumberingForSelectedDisplayDimensions
        ClearCurrentSheet
        ClearAllSheets
        ApplyNumberingToAllInSelectedView
        ClearSelectedDimensions
        ClearSelectedView
    End Enum

    ''' <summary>
    ''' Assigns group numbers to each ViewObj in the provided list,
    ''' ensuring that objects with Group > 0 retain their own groups.
    ''' Objects with Group = 0 are assigned incremental group numbers
    ''' starting from the maximum existing group number + 1.
    ''' </summary>
    ''' <param name="objects">List of ViewObj to process.</param>
    Public Sub AssignCodeGroups(objects As List(Of ViewObj))
        ' Collect all the existing groups from the objects that have a Group > 0
        Dim existingGroups = New List(Of Double)
        For Each viewObj In objects
            ' Only positive groups count as taken; zero means the object still needs a group.
            If viewObj.Code.Group > 0 Then existingGroups.Add(CDbl(viewObj.Code.Group))
        Next

        ' Order the objects according to their priority
        ' in order to assign them the new code group number (automatically)

        objects = (From obj In objects Order By obj.HasPriority Descending).ToList

        ' Get the maximum existing group number
        Dim maxExistingGroup As Double = If(existingGroups.Count > 0, existingGroups.Max, 0)

        ' Assign groups to objects with Group = 0
        ' NOTE: Group numbers are assigned incrementally starting from the maxExistingGroup + 1
        For Each viewObj In objects
            ' The list was ordered with HasPriority objects first above, so those receive new
            ' groups before the others.
            If viewObj.Code.Group = 0 Then
                ' With existing groups {2, 4}, new groups are numbered 5, 6 and so on.
                maxExistingGroup += 1 '(New Group number)
                viewObj.Code.Group = CInt(maxExistingGroup)
            End If
        Next
    End Sub
End Module
