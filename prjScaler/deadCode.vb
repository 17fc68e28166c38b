' Labels connected pixels of a color-index grid: Regionize walks the grid and, for each colored
' cell, asks getNeighbors for the labels already written around it, then either reuses a matching
' label or opens a new one.
Imports LANLAVIO
Imports telbeLor.Basic
Module deadCode

    Public Function Regionize(ByVal iMaxColor As Integer, ByVal iColor(,) As Integer) As Integer(,)
        Dim iX, iY As Integer
        Dim j As Integer
        Dim bDupNear As Boolean
        Dim iLabel As Integer
        Dim cDup As New Collection
        Dim iCount(iMaxColor - 1) As Integer
        Dim iNeighbors() As Integer
        Dim iReturn(,) As Integer

        ' The output has the same bounds as the input; cells not yet visited or with color 0 stay
        ' 0, and getNeighbors reports them as 0.
        ReDim iReturn(iColor.GetUpperBound(0), iColor.GetUpperBound(1))

        iLabel = 0

        For iX = 0 To iColor.GetLength(0) - 1
            For iY = 0 To iColor.GetLength(1) - 1
                bDupNear = False
                If iColor(iX, iY) > 0 Then
                    iNeighbors = getNeighbors(iReturn, iX, iY)
                    For j = 0 To iNeighbors.Length - 1
                        ' A neighbor's label is adopted when it equals the cell's color Mod
                        ' iMaxColor; a later match in this loop overwrites an earlier one.
                        If iNeighbors(j) = iColor(iX, iY) Mod iMaxColor Then
                            iReturn(iX, iY) = iNeighbors(j)
                            bDupNear = True

                        End If
                    Next
                    If Not bDupNear Then
                        iLabel += 1
                        iCount(iColor(iX, iY) - 1) += 1
                        ' New labels are the color times that color's running count, e.g. the
                        ' third new region of color 2 is labelled 6.
                        iReturn(iX, iY) = iColor(iX, iY) * iCount(iColor(iX, iY) - 1)
                    End If

                    If bDupNear Then
                        For j = 0 To iNeighbors.Length - 1
                            If iNeighbors(j) <> iReturn(iX, iY) And iNeighbors(j) > 0 Then
                                If iNeighbors(j) Mod iMaxColor = iReturn(iX, iY) Mod iMaxColor Then
                                    cDup.Add(New Point(iNeighbors(j), iReturn(iX, iY)))
                                End If
                            End If
                        Next
                    End If


                End If
            Next
        Next
        Return iReturn
    End Function

    ''' <summary>
    ''' Returns the values of the edge-adjacent cells in the order left, right, above, below,
    ''' skipping any outside the array, so a corner gives 2 values, an edge 3 and an interior cell
    ''' 4.
    ''' </summary>
    Public Function getNeighbors(ByVal iArray(,) As Integer, ByVal iX As Integer, ByVal iY As Integer) As Integer()
        Dim iReturn(3) As Integer
        Dim iCur As Integer = 0
        If iX > 0 Then
            iReturn(iCur) = iArray(iX - 1, iY)
            iCur += 1
        End If
        If iX < iArray.GetLength(0) - 1 Then
            iReturn(iCur) = iArray(iX + 1, iY)
            iCur += 1
        End If
        If iY > 0 Then
            iReturn(iCur) = iArray(iX, iY - 1)
            iCur += 1
        End If
        If iY < iArray.GetLength(1) - 1 Then
            iReturn(iCur) = iArray(iX, iY + 1)
            iCur += 1
        End If
        ' Trims unused slots, e.g. cell (0, 0) of a 5×5 array keeps only its right and below
        ' values.
        ReDim Preserve iReturn(iCur - 1)

        Return iReturn
    End Function
End Module
