' Keeps a list of error handlers and relays each error, clear and debug message to all of them in
' list order, while tracking one shared error flag of its own. errAssert sets that flag and
' errClear resets it, whatever the listed handlers report, and dbgDisplay leaves it alone.
Imports LANLAVIO.selreLin
Namespace selreLin
    Public Class Handlers : Inherits System.Collections.CollectionBase : Implements iHandler
#Region " IPC Properties "
        Public Sub New()
            MyBase.New()
        End Sub
        Default Public Property Item(ByVal iIndex As Integer) _
                As iHandler
            Get
                Return CType(List.Item(iIndex), iHandler)
            End Get
            Set(ByVal oValue As iHandler)
                List.Item(iIndex) = oValue
            End Set
        End Property
#End Region
#Region " Private Properties "
        ''' <summary>
        ''' Starts True, so errExists reports an error before any errClear has run, and the document
        ''' load and save therefore call errClear after their first success.
        ''' </summary>
        Private bmError As Boolean = True
#End Region
#Region " IPC Methods "
        Public Function Add(ByVal oValue As iHandler) As Integer
            Add = List.Add(oValue)
        End Function
        Public Sub Concatenate(ByRef oHnd As Handlers)
            ' Items already in the list are skipped, so merging the same collection twice adds
            ' nothing more.
            For Each oItem As iHandler In oHnd
                If List.Contains(oItem) = False Then List.Add(oItem)
            Next
        End Sub
        Public Sub Remove(ByVal oValue As iHandler)
            List.Remove(oValue)
        End Sub
        Public Function Contains(ByVal oValue As iHandler) As Boolean
            Contains = List.Contains(oValue)
        End Function
#End Region
#Region " iHandler Methods "
        Public ReadOnly Property errExists() As Boolean Implements iHandler.errExists
            Get
                Return bmError
            End Get
        End Property
        Public Sub errAssert(ByVal sSrc As String, ByVal sText As String) Implements iHandler.errAssert
            ' With no handler listed, the message is raised as an exception formatted as
            ' [source]-->text instead, and the flag is left unchanged.
            If List.Count = 0 Then
                Throw New Exception("[" & sSrc & "]-->" & sText)
            End If
            For Each oItem As iHandler In List
                oItem.errAssert(sSrc, sText)
            Next : bmError = True
        End Sub
        Public Sub errClear(ByVal sSrc As String, ByVal sText As String) Implements iHandler.errclear
            For Each oItem As iHandler In List
                oItem.errClear(sSrc, sText)
            Next : bmError = False
        End Sub
        Public Sub dbgDisplay(ByVal sSrc As String, ByVal sText As String) Implements selreLin.iHandler.dbgDisplay
            For Each oItem As iHandler In List
                oItem.dbgDisplay(sSrc, sText)
            Next
        End Sub
#End Region
    End Class
End Namespace
