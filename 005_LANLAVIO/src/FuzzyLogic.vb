''' <summary>
''' Membership in this colour depends only on the distance from its centre in the U-V plane.
''' Deviation sets how fast membership fades with that distance.
''' </summary>
Public Class FuzzyColor
    'Color Class that introduces some uncertainty in the boundaries of the 
    'color.
    Public ID As Integer = 1
    Public Name As String = "Undefined Color"
    Public Y As Double 'Values of the color in the YUV plane.
    Public U As Double
    Public V As Double
    Public Deviation As Double = 16.0
    Public Sub New(ByVal iID As Integer, ByVal sName As String, ByVal dY As Double, ByVal dU As Double, ByVal dV As Double, Optional ByVal dDeviation As Double = 16.0)
        ID = iID
        Name = sName
        Y = dY
        U = dU
        V = dV
        Deviation = dDeviation
    End Sub
    Public Function Probability(ByVal dU As Double, ByVal dV As Double) As Double
        Dim dProb As Double = 0
        Dim dDist As Double
        Dim fzzy As FuzzyDouble
        ' This is the Euclidean distance in U-V, scored by a Gaussian centred on zero.
        dDist = Math.Sqrt((U - dU) ^ 2 + (V - dV) ^ 2)
        fzzy = New FuzzyDouble(0, Deviation)
        dProb += 1 * fzzy.Probability(dDist)

        Return dProb
    End Function
End Class
Public Class FuzzyDouble
    'Class that creates a fuzzy set regarding the scalar value of an input.
    'The main difference with a whole set is twofold (1) The output is 
    'continuous between [0,1]
    Public Value As Double
    Public Deviation As Double
    Public Sub New(Optional ByVal dValue As Double = 0, Optional ByVal dDev As Double = 1)
        Value = dValue
        Deviation = dDev
    End Sub

    ''' <summary>
    ''' Returns 1 at Value, about 0.607 one Deviation away (exp(-0.5)) and about 0.135 two away. A
    ''' Deviation of zero gives 0 away from Value and NaN at it.
    ''' </summary>
    Public Function Probability(ByVal dVal As Double) As Double
        'The membership function of the fuzzy double is a gaussian of 
        'Deviation with centre
        Dim dProb As Double
        dProb = -(((dVal - Value) ^ 2) / (2 * Deviation ^ 2))
        dProb = Math.Exp(dProb)

        Return dProb
    End Function
End Class
