' Members a type provides to expose a scaling switch, font size, width and height.
Option Strict On
Option Explicit On 

Namespace lorraVex

Public Interface iScalable

    Property Scalable() As Boolean

    Property scaleFontSize() As Double
    Property scaleWidth() As Integer
    Property scaleHeight() As Integer

End Interface

End Namespace
