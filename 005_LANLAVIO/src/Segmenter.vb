''' <summary>
''' Colors must hold only FuzzyColor items, because For Each casts each one.
''' </summary>
Public Class Segmenter
    Public Colors As New Collection
    ''' <summary>
    ''' Overwrites the arrays in place: dU receives the ID of the best colour for each pixel, and dV
    ''' receives its membership. With Colors empty, every pixel becomes 0 and 0.
    ''' </summary>
    Public Sub Map(ByRef dU(,) As Double, ByRef dV(,) As Double)
        Dim iX, iY As Integer
        Dim fzzy As FuzzyColor
        Dim dProb As Double
        Dim dComp As Double
        Dim iComp As Double
        'First we start by mapping all the passed gaussians to colors
        For iX = 0 To dU.GetUpperBound(0)
            For iY = 0 To dU.GetUpperBound(1)
                iComp = 0
                dComp = 0
                For Each fzzy In Colors
                    dProb = fzzy.Probability(dU(iX, iY), dV(iX, iY))
                    ' The strict comparison keeps the first colour in collection order on a tie.
                    If dProb > dComp Then
                        iComp = fzzy.ID
                        dComp = dProb
                    End If
                Next
                dU(iX, iY) = iComp
                dV(iX, iY) = dComp
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns the regions of a colour map such as Map leaves in dU, found by the connected
    ''' components pass of IntensityMap.Regionalize. Each pixel weighs 1, so a region's centre is
    ''' the mean of its pixels and its Strength equals its Count.
    ''' </summary>
    Public Function Segment(ByVal dColor(,) As Double) As Collection
        'Segmentation only of the specified colors in the vector using a simple connected components pass
        Dim iColor As Integer
        Dim iX, iY As Integer
        Dim iLabels(,) As Integer = New Integer(dColor.GetUpperBound(0), dColor.GetUpperBound(1)) {}
        iColor = Colors.Count
        Dim dSegs(,) As Double = New Double(dColor.GetUpperBound(0), dColor.GetUpperBound(1)) {}
        For iX = 0 To dColor.GetUpperBound(0)
            For iY = 0 To dColor.GetUpperBound(1)
                iLabels(iX, iY) = CInt(dColor(iX, iY))
                dSegs(iX, iY) = 1
            Next
        Next
        Return New IntensityMap(dColor.GetLength(0), dColor.GetLength(1)).Regionalize(iColor, iLabels, dSegs)
    End Function
    ''' <summary>
    ''' Collects the 4-connected neighbours of (iX, iY) in the order x-1, x+1, y-1, y+1. Neighbours
    ''' beyond the array edges are skipped.
    ''' </summary>
    Public Shared Function getNeighbors(ByVal dArray(,) As Double, ByVal iX As Double, ByVal iY As Double) As Double()
        Dim iCount As Integer = 0
        Dim dRet(3) As Double
        If iX > 0 Then
            dRet(iCount) = dArray(CInt(iX - 1), CInt(iY))
            iCount += 1
        End If
        If iX < dArray.GetLength(0) - 1 Then
            dRet(iCount) = dArray(CInt(iX + 1), CInt(iY))
            iCount += 1
        End If
        If iY > 0 Then
            dRet(iCount) = dArray(CInt(iX), CInt(iY - 1))
            iCount += 1
        End If
        If iY < dArray.GetLength(1) - 1 Then
            dRet(iCount) = dArray(CInt(iX), CInt(iY + 1))
            iCount += 1
        End If
        ReDim Preserve dRet(iCount - 1)
        Return dRet
    End Function

End Class
