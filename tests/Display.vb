''' <summary>
''' Lets the message loop run for a while, so that shown forms paint and their timers fire.
''' </summary>
Public Module Display
    Public Sub Pump(ByVal iMilliseconds As Integer)
        Dim tEnd As Date = Now.AddMilliseconds(iMilliseconds)
        While Now < tEnd
            Application.DoEvents()
        End While
    End Sub
End Module
