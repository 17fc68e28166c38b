''' <summary>
''' Membership in this colour depends on the distance from its centre: in the U-V plane for
''' Probability(u, v), and in Y, U and V weighed by each channel's Relevance for
''' Probability(y, u, v). Deviation sets how fast membership fades with that distance.
''' </summary>
Public Class FuzzyColor
    'Color Class that introduces some uncertainty in the boundaries of the 
    'color.
    Public ID As Integer = 1
    Public Name As String = "Undefined Color"
    Public Y As New FuzzyDouble 'Values of the color in the YUV plane.
    Public U As New FuzzyDouble
    Public V As New FuzzyDouble
    Public Deviation As Double = 16.0
    Public Sub New(ByVal iID As Integer, ByVal sName As String, ByVal dY As Double, ByVal dU As Double, ByVal dV As Double, Optional ByVal dDeviation As Double = 16.0)
        Me.New(iID, sName, dDeviation)
        SetColor(dY, dU, dV)
    End Sub
    Public Sub New(ByVal iID As Integer, ByVal sName As String, ByVal dDeviation As Double)
        ID = iID
        Name = sName
        Deviation = dDeviation
    End Sub
    Public Sub SetColor(ByVal dY As Double, ByVal dU As Double, ByVal dV As Double)
        Y.Value = dY
        U.Value = dU
        V.Value = dV
    End Sub
    ''' <summary>
    ''' Each channel's difference is multiplied by its Relevance before the Euclidean distance is
    ''' taken, so a Relevance of 0 ignores that channel.
    ''' </summary>
    Public Function Probability(ByVal dY As Double, ByVal dU As Double, ByVal dV As Double) As Double
        Dim dDist As Double
        Dim fzzy As FuzzyDouble
        dDist = Math.Sqrt((Y.Relevance * (Y.Value - dY)) ^ 2 + (U.Relevance * (U.Value - dU)) ^ 2 + (V.Relevance * (V.Value - dV)) ^ 2)
        fzzy = New FuzzyDouble(0, Deviation)

        Return fzzy.Probability(dDist)
    End Function
    Public Function Probability(ByVal dU As Double, ByVal dV As Double) As Double
        Dim dProb As Double = 0
        Dim dDist As Double
        Dim fzzy As FuzzyDouble
        ' This is the Euclidean distance in U-V, scored by a Gaussian centred on zero.
        dDist = Math.Sqrt((U.Value - dU) ^ 2 + (V.Value - dV) ^ 2)
        fzzy = New FuzzyDouble(0, Deviation)
        dProb += fzzy.Probability(dDist)

        Return dProb
    End Function
End Class
Public Class FuzzyDouble
    'Class that creates a fuzzy set regarding the scalar value of an input.
    'The main difference with a whole set is twofold (1) The output is 
    'continuous between [0,1]
    Public Value As Double
    Public Deviation As Double
    Public Relevance As Double = 1 'Weight of this value in a FuzzyColor's distance.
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
