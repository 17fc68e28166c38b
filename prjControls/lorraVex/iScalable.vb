' Implementers expose a read-write scaling flag plus font, width and height scale values.
Namespace lorraVex
    Public Interface iScalable
        Property Scalable() As Boolean
        Property scaleFontSize() As Double
        Property scaleWidth() As Integer
        Property scaleHeight() As Integer

    End Interface
End Namespace
