''' <summary>
''' Converts a positive integer Id to and from a formatted code described by a mask, treating the
''' mask's placeholder runs as digits of one mixed-radix number. ParseMask splits the mask into
''' literal and placeholder blocks, each with a capacity. EncodeFromId divides Id-1 through those
''' capacities from the rightmost block leftward. ToId matches the upper-cased code against a regex
''' built from the same blocks and folds the captured parts back from left to right. Runs of '0' are
''' fixed-width 1-based digits, '#' up to n unpadded digits, 'A' fixed-width base-26 letters, and
''' '@' one to n letters counted spreadsheet-column style.
''' </summary>
Public Class SequentialMaskedIdentification

    ''' <summary>
    ''' Kept at 1 or above by the setter; the constructor assigns through the property, so no
    ''' instance can hold a smaller value.
    ''' </summary>
    Private _Id As Integer
    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            If value < 1 Then
                Throw New ArgumentOutOfRangeException(NameOf(value), $"Id must be greater than or equal to 1.")
            End If
            _Id = value
        End Set
    End Property

    Public Sub New(id As Integer)
        Me.Id = id
    End Sub

    ''' <summary>
    ''' Overloads rather than Overrides, so the parameterless ToString still comes from Object.
    ''' Throws OverflowException when Id-1 reaches the mask's total capacity.
    ''' </summary>
    Public Overloads Function ToString(mask As String) As String
        Return EncodeFromId(Me.Id, mask)
    End Function

    Public Shared Function ToId(code As String, mask As String) As Integer
        If String.IsNullOrWhiteSpace(mask) Then
            Throw New ArgumentException($"Mask cannot be empty.", NameOf(mask))
        End If
        If String.IsNullOrWhiteSpace(code) Then
            Throw New ArgumentException($"Code cannot be empty.", NameOf(code))
        End If
        Dim blocks = ParseMask(mask)
        ' Capture group numbers follow placeholder order, because escaped literal text adds no
        ' groups of its own.
        Dim matcher = BuildMaskRegex(blocks).Match(code.ToUpperInvariant())
        If Not matcher.Success Then
            Throw New FormatException($"Code does not match the provided mask.")
        End If

        ' Folds blocks left to right as total = total * capacity + local. For mask "AA-00"
        ' (capacities 676 and 99), code "AB-01" gives (0*676+1)*99+0 = 99, so the result is Id
        ' 100.
        Dim totalIndex As Long = 0
        Dim groupNumber As Integer = 1
        For Each block In blocks.Where(Function(b) b.IsPlaceholder)
            Dim value = matcher.Groups(groupNumber).Value
            groupNumber += 1
            Dim localIndex = DecodeBlock(block, value)
            totalIndex = checked_mul_add(totalIndex, block.Capacity, localIndex)
        Next
        ' Keeps totalIndex + 1 within Integer before the CInt conversion.
        If totalIndex >= Integer.MaxValue Then
            Throw New OverflowException($"Decoded Id exceeds Integer range.")
        End If
        Return CInt(totalIndex + 1)
    End Function

    Public Shared Function FromCode(code As String, mask As String) As SequentialMaskedIdentification
        Return New SequentialMaskedIdentification(ToId(code, mask))
    End Function

    Private Shared Function EncodeFromId(id As Integer, mask As String) As String
        If String.IsNullOrWhiteSpace(mask) Then
            Throw New ArgumentException($"Mask cannot be empty.", NameOf(mask))
        End If
        If id < 1 Then
            Throw New ArgumentOutOfRangeException(NameOf(id), $"Id must be greater than or equal to 1.")
        End If
        Dim blocks = ParseMask(mask)

        Dim totalCapacity As Long = 1
        For Each block In blocks.Where(Function(b) b.IsPlaceholder)
            totalCapacity = checked_mul(totalCapacity, block.Capacity)
        Next

        ' Ids are 1-based and indices are 0-based. For "AA-00", Id 100 gives index 99; 99 mod 99 =
        ' 0 becomes "01", and the quotient 1 becomes "AB".
        Dim index As Long = id - 1
        If index >= totalCapacity Then
            Throw New OverflowException($"Id {id} exceeds mask capacity ({totalCapacity}).")
        End If

        ' Keyed by block position so the second pass can interleave the encoded parts with the
        ' literal blocks in mask order.
        Dim blockValues As New Dictionary(Of Integer, Long)
        For i = blocks.Count - 1 To 0 Step -1
            Dim block = blocks(i)
            If Not block.IsPlaceholder Then
                Continue For
            End If
            ' The rightmost placeholder is the least significant digit, matching the fold order in
            ' ToId.
            Dim localValue = index Mod block.Capacity
            index = index \ block.Capacity
            blockValues(i) = localValue
        Next

        Dim sb As New System.Text.StringBuilder
        For i = 0 To blocks.Count - 1
            Dim block = blocks(i)
            If block.IsPlaceholder Then
                sb.Append(EncodeBlock(block, blockValues(i)))
            Else
                sb.Append(block.Text)
            End If
        Next
        Return sb.ToString()
    End Function

    Private Shared Function BuildMaskRegex(blocks As List(Of MaskBlock)) As Text.RegularExpressions.Regex
        Dim builder As New Text.StringBuilder("^")
        For Each block In blocks
            If block.IsPlaceholder Then
                ' '0' and 'A' require exactly Length characters, while '#' and '@' accept 1 to
                ' Length characters.
                Select Case block.Token()
                    Case "0"c
                        builder.Append("([0-9]{").Append(block.Length()).Append("})")
                    Case "A"c
                        builder.Append("([A-Z]{").Append(block.Length()).Append("})")
                    Case "#"c
                        builder.Append("([0-9]{1,").Append(block.Length()).Append("})")
                    Case "@"c
                        builder.Append("([A-Z]{1,").Append(block.Length()).Append("})")
                End Select
            Else
                ' The code is upper-cased before matching, so literal text is compared upper-cased too.
                builder.Append(System.Text.RegularExpressions.Regex.Escape(block.Text().ToUpperInvariant()))
            End If
        Next
        builder.Append("$")
        Return New System.Text.RegularExpressions.Regex(builder.ToString(), System.Text.RegularExpressions.RegexOptions.CultureInvariant)
    End Function

    Private Shared Function ParseMask(mask As String) As List(Of MaskBlock)
        Dim blocks As New List(Of MaskBlock)
        Dim pos As Integer = 0
        While pos < mask.Length
            Dim currentChar = mask(pos)
            If IsPlaceholder(currentChar) Then
                Dim start = pos
                ' Consecutive identical placeholder characters merge into one block, and a
                ' different character starts a new one, so "AA00" yields A(2) and 0(2).
                While pos < mask.Length AndAlso mask(pos) = currentChar
                    pos += 1
                End While
                Dim length As Integer = pos - start
                blocks.Add(New MaskBlock(currentChar, length))
            Else
                Dim start = pos
                While pos < mask.Length AndAlso Not IsPlaceholder(mask(pos))
                    pos += 1
                End While
                Dim text = mask.Substring(start, pos - start)
                blocks.Add(New MaskBlock(text))
            End If
        End While
        ' A mask of only literals would have capacity 1 and could encode nothing but Id 1, so it
        ' is rejected.
        If Not blocks.Any(Function(b) b.IsPlaceholder) Then
            Throw New ArgumentException($"Mask must contain at least one placeholder (0, A, #, @).", NameOf(mask))
        End If
        Return blocks
    End Function

    Private Shared Function IsPlaceholder(ch As Char) As Boolean
        Return ch = "0"c OrElse ch = "A"c OrElse ch = "#"c OrElse ch = "@"c
    End Function

    Private Shared Function DecodeBlock(block As MaskBlock, part As String) As Long
        Select Case block.Token()
            Case "0"c
                Dim value = DecodeBase10(part)
                ' '0' blocks hold 1 to 10^n-1, so an all-zero part such as "00" is rejected. The
                ' stored local value is shifted down to 0-based.
                If value < 1 OrElse value > block.Capacity Then
                    Throw New FormatException($"Code exceeds {block.Token} block capacity.")
                End If
                Return value - 1
            Case "#"c
                ' The regex already limits the part to Length digits, so the value stays below
                ' 10^Length.
                Return DecodeBase10(part)
            Case "A"c
                Return DecodeFixedAlpha(part)
            Case "@"c
                Dim value = DecodeExcelAlpha(part)
                If value >= block.Capacity Then
                    Throw New FormatException($"Code exceeds {block.Token} block capacity.")
                End If
                Return value
            Case Else
                Throw New NotSupportedException($"Unsupported token '{block.Token}'.")
        End Select
    End Function

    Private Shared Function EncodeBlock(block As MaskBlock, localIndex As Long) As String
        Select Case block.Token()
            Case "0"c
                Return (localIndex + 1).ToString().PadLeft(block.Length, "0"c)
            Case "#"c
                Return localIndex.ToString()
            Case "A"c
                Return EncodeFixedAlpha(localIndex, block.Length)
            Case "@"c
                Return EncodeExcelAlpha(localIndex)
            Case Else
                Throw New NotSupportedException($"Unsupported token '{block.Token}'.")
        End Select
    End Function

    ''' <summary>
    ''' Only called on regex-captured digit runs, so each character maps to 0-9.
    ''' </summary>
    Private Shared Function DecodeBase10(value As String) As Long
        Dim result As Long = 0
        For Each ch In value
            result = checked_mul_add(result, 10, AscW(ch) - AscW("0"c))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Reads letters as plain base-26 digits with A=0, so "BB" gives 1*26+1 = 27.
    ''' </summary>
    Private Shared Function DecodeFixedAlpha(value As String) As Long
        Dim result As Long = 0
        For Each ch In value
            result = checked_mul_add(result, 26, AscW(ch) - AscW("A"c))
        Next
        Return result
    End Function

    ''' <summary>
    ''' A mask is valid when encoding Id 1 succeeds. Parsing errors, unsupported content and
    ''' capacity overflow all surface as exceptions and yield False.
    ''' </summary>
    Public Shared Function IsMaskValid(mask As String) As Boolean
        If String.IsNullOrWhiteSpace(mask) Then
            Return False
        End If
        Try
            Dim temp As New SequentialMaskedIdentification(1)
            temp.ToString(mask)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes digits from the right and leaves leading positions as 'A' (zero). Value 27 with
    ''' length 2 gives "BB".
    ''' </summary>
    Private Shared Function EncodeFixedAlpha(value As Long, length As Integer) As String
        Dim chars(length - 1) As Char
        Dim remaining = value
        For i = length - 1 To 0 Step -1
            Dim remainder As Integer = CInt(remaining Mod 26)
            chars(i) = ChrW(65 + remainder)
            remaining = remaining \ 26
        Next
        Return New String(chars)
    End Function

    ''' <summary>
    ''' Bijective base 26 shifted to 0-based: "A" is 0, "Z" is 25 and "AA" is (1*26+1)-1 = 26.
    ''' </summary>
    Private Shared Function DecodeExcelAlpha(value As String) As Long
        Dim result As Long = 0
        For Each ch In value
            result = checked_mul_add(result, 26, AscW(ch) - AscW("A"c) + 1)
        Next
        Return result - 1
    End Function

    ''' <summary>
    ''' Inverse of DecodeExcelAlpha. For 26, n starts at 27, becomes 26 and yields 'A', then 1
    ''' becomes 0 and yields another 'A', giving "AA".
    ''' </summary>
    Private Shared Function EncodeExcelAlpha(value As Long) As String
        Dim n = value + 1
        Dim builder As New List(Of Char)
        While n > 0
            n -= 1
            Dim remainder = n Mod 26
            builder.Add(ChrW(65 + remainder))
            n \= 26
        End While
        builder.Reverse()
        Return New String(builder.ToArray())
    End Function

    ''' <summary>
    ''' Used only to size block capacities, so an oversized block length fails when the mask is
    ''' parsed.
    ''' </summary>
    Private Shared Function checked_pow(baseValue As Integer, exp As Integer) As Long
        Dim result As Long = 1
        For i = 1 To exp
            result = checked_mul(result, baseValue)
        Next
        Return result
    End Function

    Private Shared Function checked_mul(left As Long, right As Long) As Long
        ' The zero shortcut also avoids dividing by zero in the bound check below. Callers pass
        ' only non-negative operands, which that check relies on.
        If left = 0 OrElse right = 0 Then
            Return 0
        End If
        If left > Long.MaxValue \ right Then
            Throw New OverflowException($"Capacity is too large.")
        End If
        Return left * right
    End Function

    Private Shared Function checked_mul_add(acc As Long, factor As Long, addValue As Long) As Long
        Dim mulResult = checked_mul(acc, factor)
        ' Checks the addition against Long.MaxValue before performing it, just as checked_mul does
        ' for the product.
        If mulResult > Long.MaxValue - addValue Then
            Throw New OverflowException($"Value is too large.")
        End If
        Return mulResult + addValue
    End Function

    Private NotInheritable Class MaskBlock
        ''' <summary>
        ''' Defaults to True, and only the literal-text constructor sets it to False.
        ''' </summary>
        Public ReadOnly Property IsPlaceholder As Boolean = True
        Public ReadOnly Property Token As Char
        Public ReadOnly Property Text As String
        Public ReadOnly Property Length As Integer
        Public ReadOnly Property Capacity As Long

        Public Sub New(token As Char, length As Integer)
            Me.Token = token
            Me.Length = length
            Select Case token
                Case "0"c
                    ' The all-zero value is unused because '0' blocks are 1-based, so two digits
                    ' give 99 values.
                    Capacity = checked_pow(10, length) - 1
                Case "#"c
                    Capacity = checked_pow(10, length)
                Case "A"c
                    Capacity = checked_pow(26, length)
                Case "@"c
                    ' Counts every word length from 1 to Length, so Length 2 gives 26 + 676 = 702
                    ' values, "A" through "ZZ".
                    Dim totalCapacity As Long = 0
                    For l = 1 To length
                        totalCapacity += checked_pow(26, l)
                    Next
                    Capacity = totalCapacity
                Case Else
                    Throw New NotSupportedException($"Unsupported token '{token}'.")
            End Select
        End Sub

        Public Sub New(text As String)
            Me.IsPlaceholder = False
            Me.Token = Chr(0)
            Me.Length = text.Length
            Me.Text = text
            ' Capacity 1 leaves a product of capacities unchanged, although callers filter literal
            ' blocks out anyway.
            Me.Capacity = 1
        End Sub
    End Class
End Class
