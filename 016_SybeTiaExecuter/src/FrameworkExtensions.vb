Imports System.Runtime.CompilerServices

''' <summary>
''' Members of newer .NET that the code calls and .NET Framework 4.8 lacks, with their behaviour.
''' </summary>
Public Module FrameworkExtensions

    <Extension>
    Public Function FirstOrDefault(Of T)(source As IEnumerable(Of T), defaultValue As T) As T
        For Each item In source
            Return item
        Next
        Return defaultValue
    End Function

    <Extension>
    Public Function FirstOrDefault(Of T)(source As IEnumerable(Of T), predicate As Func(Of T, Boolean), defaultValue As T) As T
        For Each item In source
            If predicate(item) Then Return item
        Next
        Return defaultValue
    End Function

    <Extension>
    Public Function TryAdd(Of TKey, TValue)(dictionary As IDictionary(Of TKey, TValue), key As TKey, value As TValue) As Boolean
        If dictionary.ContainsKey(key) Then Return False
        dictionary.Add(key, value)
        Return True
    End Function

    <Extension>
    Public Function SkipLast(Of T)(source As IEnumerable(Of T), count As Integer) As IEnumerable(Of T)
        Dim items = source.ToList()
        Return items.Take(Math.Max(0, items.Count - count))
    End Function

End Module
