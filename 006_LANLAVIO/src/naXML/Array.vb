' Keyed collection of xmlKeyed members that reads and writes itself as an XML element, holding
' nested parameter, limit and array members. xmlRead first lets the base class read the element,
' then creates one member for each child element whose name memberCreate recognizes, keys it by
' the child's id attribute and lets it read its own element. xmlWrite appends each member's
' element to the base element in turn. Members live in a Hashtable keyed by ID, so enumeration and
' written order follow the hash table rather than the input order. Nested arrays make Clone,
' Update and testObj recurse.
Option Explicit On 

Imports System.Xml

Namespace naXML

Public Class Array : Inherits LANLAVIO.naXML.xmlTangible : Implements IEnumerable

    Private Const XML_ROOT_NODE As String = "array"

    Private omItems As New Hashtable

    ''' <summary>
    ''' Getting a missing key returns Nothing; setting adds or replaces the entry without touching
    ''' the member's ID.
    ''' </summary>
    Public Default Property Item(ByVal sKey As String) As Object
        Get
            Item = omItems.Item(sKey)
        End Get
        Set(ByVal Value As Object)
            omItems.Item(sKey) = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the member's ID to the key so the two stay equal; Hashtable.Add throws on a duplicate
    ''' key.
    ''' </summary>
    Public Sub Add(ByVal sKey As String, ByRef oNew As xmlKeyed)
        oNew.ID = sKey
        omItems.Add(sKey, oNew)
    End Sub

    Public Function Count() As Integer
        Count = omItems.Count()
    End Function

    Public Sub Remove(ByVal sKey As String)
        omItems.Remove(sKey)
    End Sub

    Public Function Contains(ByVal sKey As String) As Boolean
        Contains = omItems.Contains(sKey)
    End Function

    Public Sub Clear()
        omItems.Clear()
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return omItems.GetEnumerator()
    End Function

    '---------------------------------------------------------------------------
    '   PROTECTED MEMBERS
    '---------------------------------------------------------------------------

    Protected Function memberCreate(ByRef sType As String) As xmlKeyed
        ' Matches type names regardless of case; an unrecognized name leaves the result Nothing.
        Select Case sType.ToLower
            Case "parameter"
                memberCreate = New LANLAVIO.naXML.Parameter
            Case "limit"
                memberCreate = New LANLAVIO.naXML.Limit
            Case XML_ROOT_NODE
                memberCreate = New LANLAVIO.naXML.Array
            Case Else
        End Select
    End Function

    Protected Function Create(ByVal sKey As String, ByVal sType As String) As xmlKeyed
        Create = memberCreate(sType)
        Add(sKey, Create)
    End Function

    Protected Function memberIsValid(ByRef sType As String) As Boolean
        ' Builds a throwaway member only to test whether the type name is known.
        If memberCreate(sType) Is Nothing Then Return False Else Return True
    End Function

    '---------------------------------------------------------------------------
    '   PUBLIC MEMBERS
    '---------------------------------------------------------------------------

    Public Overrides Function testObj(ByRef oPrms As System.Collections.Hashtable) As Boolean
        testObj = False
        If oPrms.Contains("variable") Then
            ' Delegates to the member named by the variable entry, which recurses into nested
            ' arrays; an absent name answers False.
            If Contains(oPrms("variable")) Then testObj = Item(oPrms("variable")).testObj(oPrms)
        End If
    End Function

    Public Overrides Function Clone() As Object
        Dim xCln As New LANLAVIO.naXML.Array 'Return value.
        xCln.ID = ID
        xCln.Enabled = Enabled
        xCln.Tag = Tag
        xCln.Text = Text
        xCln.Visible = Visible
        xCln.Clear()
        ' Each member is cloned and added under its ID, so nested arrays are copied through their
        ' own Clone.
        For Each ixItem As DictionaryEntry In omItems
            xCln.Add(ixItem.Value.ID, ixItem.Value.Clone)
        Next 'ixItem
        Return xCln
    End Function

    Public Sub Update(ByVal oArray As LANLAVIO.naXML.Array)

        For Each ixItem As DictionaryEntry In oArray
            Dim xMember As xmlKeyed = ixItem.Value
            If Contains(xMember.ID) Then
                ' Nested arrays merge recursively, other existing members are replaced by a clone,
                ' and new IDs are added as given.
                If TypeOf Item(xMember.ID) Is LANLAVIO.naXML.Array Then
                    Item(xMember.ID).Update(xMember)
                Else
                    Item(xMember.ID) = xMember.Clone
                End If
            Else
                Add(xMember.ID, xMember)
            End If
        Next 'ixItem
    End Sub

    Public Overrides Sub xmlRead(ByRef oNode As System.Xml.XmlElement)
        Dim xSub As xmlKeyed, eNode As XmlElement, sType As String
        MyBase.xmlRead(oNode)
        For Each eNode In oNode.SelectNodes("*")
            sType = eNode.Name.ToLower
            If memberIsValid(sType) Then
                ' Every accepted child must carry an id attribute; elements with other names are
                ' skipped.
                xSub = Create(eNode.Attributes.GetNamedItem("id").Value, sType)
                xSub.xmlRead(eNode)
            End If
        Next 'eNode
    End Sub

    Public Overrides Function xmlWrite(ByRef xOut As System.Xml.XmlDocument) As System.Xml.XmlElement

        xmlWrite = MyBase.xmlWrite(xOut)
        For Each xIterate As DictionaryEntry In omItems
            xmlWrite.AppendChild(xIterate.Value.xmlWrite(xOut))
        Next 'xIterate

    End Function

    '---------------------------------------------------------------------------
    '   CONSTRUCTORS
    '---------------------------------------------------------------------------

    Public Sub New()
        Root = XML_ROOT_NODE
    End Sub

    Public Sub New(ByVal sID As String)
        ID = sID
        Root = XML_ROOT_NODE
    End Sub

    Public Sub New(ByRef oNode As XmlElement)
        xmlRead(oNode)
        Root = XML_ROOT_NODE
    End Sub

End Class

End Namespace
