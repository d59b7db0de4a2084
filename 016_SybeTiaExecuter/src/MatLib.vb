''' <summary>
''' Matrix helpers.
''' </summary>
Public Module MatLib

    ''' <summary>
    ''' Inverse of a 3x3 matrix by its adjugate; a singular matrix gives Nothing.
    ''' </summary>
    Public Function Inv(M(,) As Double) As Double(,)
        Dim det As Double = M(0, 0) * (M(1, 1) * M(2, 2) - M(1, 2) * M(2, 1)) -
                            M(0, 1) * (M(1, 0) * M(2, 2) - M(1, 2) * M(2, 0)) +
                            M(0, 2) * (M(1, 0) * M(2, 1) - M(1, 1) * M(2, 0))
        If det = 0 Then Return Nothing
        Dim R(2, 2) As Double
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                ' Cofactor of M(j, i), from the rows and columns other than j and i.
                Dim r1 = (j + 1) Mod 3, r2 = (j + 2) Mod 3, c1 = (i + 1) Mod 3, c2 = (i + 2) Mod 3
                R(i, j) = (M(r1, c1) * M(r2, c2) - M(r1, c2) * M(r2, c1)) / det
            Next
        Next
        Return R
    End Function

End Module
