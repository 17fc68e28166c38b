Imports System

Namespace caldaVan
''' <summary>
''' Class <c>TimeStamp</c> maintains a synchronous time stamp to make time adjacent comparisons
''' faster and less verbose than explicitly ussing <c>DateTime</c>.
''' </summary>
''' <remarks>Primary reason for compiling this into a separate utility class is so that
''' if we decide to change the underlying data definition for time, we don't end up
''' making enormous changes in our analysis classes.</remarks>
Public Class TimeStamp
    Dim tmStart As DateTime
    Dim bmStarted As Boolean

    ''' <value>
    ''' Use <c>Elapsed</c> as a constant to return a time value.
    ''' </value>
    Public ReadOnly Property Elapsed() As TimeSpan
        Get
            ' Before Start is called, Elapsed is zero.
            If bmStarted Then
                ' Uses local wall-clock time, so a clock change between Start and this reading
                ' shifts the result.
                Return Now.Subtract(tmStart)
            Else
                Return New TimeSpan(0)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Calling this again restarts the measurement.
    ''' </summary>
    Public Sub Start()
        tmStart = Now()
        bmStarted = True
    End Sub
End Class
End Namespace
