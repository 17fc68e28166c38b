Imports System.Windows.Forms
Imports MccDaq
Namespace selreLin
    ''' <summary>
    ''' Provides generic error and debug handling tools for any application,
    ''' including error log tracking and initialization procedures for such
    ''' activities.  
    ''' <TAGS>MessageBox;MsgBox;Show;Display;General;Report;Error;New;Create;Log</TAGS>
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Messager : Implements iHandler
#Region " Error Properties & Methods "
        ''' <summary>
        ''' Method displays the specified message text to the UI.
        ''' </summary>
        ''' <param name="sSrc">Calling routine name</param>
        ''' <param name="sText">Message text description</param>
        ''' <remarks>This method will show a MessageBox dialog with the calling
        ''' routine name as its caption.</remarks>
        Public Sub errAssert(ByVal sSrc As String, ByVal sText As String) Implements selreLin.iHandler.errAssert
            ' Shows a modal dialog, so the caller waits until the user dismisses it.
            MessageBox.Show(sText, sSrc, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub
        ''' <summary>
        ''' Debug text is discarded by this handler.
        ''' </summary>
        Public Sub dbgDisplay(ByVal sSrc As String, ByVal sText As String) Implements selreLin.iHandler.dbgDisplay
        End Sub
        ''' <summary>
        ''' Method performs no action for this handler.
        ''' </summary>
        Public Sub errClear(ByVal sSrc As String, ByVal sText As String) Implements selreLin.iHandler.errClear
        End Sub
        ''' <summary>
        ''' Method notifies the calling routine whether an error exists.
        ''' </summary>
        ''' <value>Always False; this handler does not track errors.
        ''' </value>
        ''' <remarks></remarks>
        Public ReadOnly Property errExists() As Boolean Implements selreLin.iHandler.errExists
            Get
                ' Handlers keeps its own flag and does not consult this value.
                Return False
            End Get
        End Property
#End Region
    End Class
    ''' <summary>
    ''' Wraps an MccDaq ErrorInfo. No message is passed to the base, so Message keeps the default
    ''' text, and the error details are available only through ErrInfo.
    ''' </summary>
    Public Class MCCException : Inherits ApplicationException
#Region " Public Methods & Properties "
        ''' <summary>
        ''' Returns reference to exception information
        ''' </summary>
        ''' <value>Reference to ErrorInfo object</value>
        ''' <remarks>Allows calling routines to monitor information contained within
        ''' the exception object.</remarks>
        Public ReadOnly Property ErrInfo() As MccDaq.ErrorInfo
            Get
                ' Nothing when the parameterless constructor was used.
                ErrInfo = omErr
            End Get
        End Property
#End Region
#Region " Private Declarations "
        ''' <summary>
        ''' Contains information describing the exception source
        ''' </summary>
        ''' <remarks></remarks>
        Private omErr As MccDaq.ErrorInfo
#End Region
#Region " Constructors & Destructors "
        ''' <summary>
        ''' Method initializes the exception message with a general description.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal oInfo As MccDaq.ErrorInfo)
            MyBase.New()
            omErr = oInfo
        End Sub
#End Region
    End Class

End Namespace
