Imports System.Xml
Imports LANLAVIO.selreLin
Imports LANLAVIO.naTest
Namespace naXML
#Region " IPC Support Object "
    ''' <summary>
    ''' Provides ground work for XML I/O of common object elements and attributes.
    ''' </summary>
    Public MustInherit Class xmlRoot : Implements ICloneable
#Region " IPC Methods "
        ''' <summary>
        ''' Method creates a shallow copy of self and returns its reference
        ''' </summary>
        ''' <returns>Any</returns>
        Public Overridable Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies field references, including event subscriber lists, so
            ' reference members are shared with the copy. Limit overrides this to copy its
            ' parameters.
            Return Me.MemberwiseClone
        End Function
#End Region
#Region " IPC Properties "
        Public Overridable Property Root() As String = "root"
#End Region
#Region " Construcion & Destruction "
#End Region
#Region " XML I/O Methods "
        ''' <summary>
        ''' Method loads element data form the node reference provided. This routine
        ''' is developed as a template which will not initialize any data. Inherited
        ''' objects must replace and override this function to perform any relevant
        ''' actions.
        ''' </summary>
        ''' <param name="oNode">Reference to the desired XmlElement object</param>
        ''' <remarks>Inherited functions should perform any necessary data parsing
        ''' before calling this function.</remarks>
        Public Overridable Sub xmlRead(ByRef oNode As XmlElement)
            ' Root takes the element's own name, so reading and then writing keeps the name found
            ' in the file.
            Root = oNode.Name
        End Sub
        ''' <summary>
        ''' Method writes element data into a newly-created XmlElement objects,
        ''' which is then returned. This function performs no assignment of the
        ''' newly created object for inherited functions.
        ''' </summary>
        ''' <param name="xOut">Reference to the parent XmlDocument object</param>
        ''' <returns>XmlElement</returns>
        ''' <remarks></remarks>
        Public Overridable Function xmlWrite(ByRef xOut As XmlDocument) As XmlElement
            ' The element is created by xOut but not attached to it. The caller must append it or
            ' write it out.
            xmlWrite = xOut.CreateElement(Root)
        End Function
#End Region
    End Class
    Public MustInherit Class xmlKeyed : Inherits xmlRoot : Implements iTestable
#Region " IPC Support Methods "
#End Region
#Region " IPC Properties "
        Public Overridable Property ID() As String
        Public Overridable Property Tag() As String
#End Region
#Region " Construcion & Destruction "
#End Region
#Region " XML I/O Methods "
        ''' <summary>
        ''' Method loads element data form the node reference provided. This routine
        ''' is developed as a template which extracts item descriptors only.
        ''' </summary>
        ''' <param name="oNode">Reference to the desired XmlElement object</param>
        ''' <remarks>Inherited functions should perform any necessary data parsing
        ''' before calling this function.</remarks>
        Public Overrides Sub xmlRead(ByRef oNode As XmlElement)
            MyBase.xmlRead(oNode)
            ' GetNamedItem returns Nothing for a missing attribute, so an element without an id
            ' throws here.
            ID = oNode.Attributes.GetNamedItem("id").Value
            ' Only child elements are read, here and in every xmlRead, so comments and text between
            ' them are passed over. Names match case-insensitively, and the last matching element
            ' wins.
            For Each oRead As XmlElement In oNode.SelectNodes("*")
                Select Case oRead.Name.ToLower
                    Case "tag" : Tag = oRead.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Method writes element data into a newly-created XmlElement objects,
        ''' which is then returned. This function will also assign the child
        ''' node data as an element within the parent node.
        ''' </summary>
        ''' <param name="xOut">Reference to the parent XmlDocument object</param>
        ''' <returns>XmlElement</returns>
        ''' <remarks></remarks>
        Public Overrides Function xmlWrite(ByRef xOut As XmlDocument) As XmlElement
            xmlWrite = MyBase.xmlWrite(xOut)
            XmlWrite.SetAttribute("id", Me.ID)
            ' An empty tag is not written. Reading a node with no tag element leaves Tag
            ' unchanged.
            If Me.Tag <> "" Then
                xmlWrite.AppendChild(xOut.CreateElement("tag"))
                xmlWrite.Item("tag").InnerText = Me.Tag
            End If
        End Function
#End Region
#Region " iTestable Methods "
        ''' <summary>
        ''' Default method for testing an object. This method should test various
        ''' property and value sets from the hashtable parameter object. By default,
        ''' any object inheriting this interface will never test favorable.
        ''' </summary>
        ''' <param name="oParams">Reference to a filled hashtable</param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Overridable Function testObj(ByRef oParams As System.Collections.Hashtable) As Boolean Implements iTestable.testObj
            ' Never matches unless a subclass overrides it.
            Return False
        End Function
#End Region
    End Class
    Public MustInherit Class xmlTangible : Inherits xmlKeyed
#Region " IPC Support Methods "
#End Region
#Region " IPC Properties "
        Public Overridable Property Enabled() As Boolean = True
        Public Overridable Property Visible() As Boolean = True
        Public Overridable Property Text() As String = ""
#End Region
#Region " Construcion & Destruction "
#End Region
#Region " XML I/O Methods "
        ''' <summary>
        ''' Method loads element data form the node reference provided. This routine
        ''' is developed as a template which extracts item descriptors only.
        ''' </summary>
        ''' <param name="oNode">Reference to the desired XmlElement object</param>
        ''' <remarks>Inherited functions should perform any necessary data parsing
        ''' before calling this function.</remarks>
        Public Overrides Sub xmlRead(ByRef oNode As XmlElement)
            MyBase.xmlRead(oNode)
            With oNode.Attributes
                ' An absent attribute leaves the current value. CBool throws on text that is
                ' neither a Boolean nor a number.
                If .GetNamedItem("visible") IsNot Nothing Then Visible = CBool(.GetNamedItem("visible").Value)
                If .GetNamedItem("enabled") IsNot Nothing Then Enabled = CBool(.GetNamedItem("enabled").Value)
            End With
            For Each oRead As XmlElement In oNode.SelectNodes("*")
                Select Case oRead.Name.ToLower
                    Case "text" : Text = oRead.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Method writes element data into a newly-created XmlElement objects,
        ''' which is then returned. This function will also assign the child
        ''' node data as an element within the parent node.
        ''' </summary>
        ''' <param name="xOut">Reference to the parent XmlDocument object</param>
        ''' <returns>XmlElement</returns>
        ''' <remarks></remarks>
        Public Overrides Function xmlWrite(ByRef xOut As XmlDocument) As XmlElement
            xmlWrite = MyBase.xmlWrite(xOut)
            ' Only False is written. Because a missing attribute is not reset on read, reading
            ' this output into an object already set to False leaves it False.
            If Not Enabled Then xmlWrite.SetAttribute("enabled", CStr(Enabled))
            If Not Visible Then XmlWrite.SetAttribute("visible", CStr(Visible))
            If Text <> "" Then
                XmlWrite.AppendChild(xOut.CreateElement("text"))
                xmlWrite.Item("text").InnerText = Text
            End If
        End Function
#End Region
    End Class
    Public Class Parameter : Inherits xmlTangible
#Region " IPC Support Methods "
        'This overrides allows for event handling during changes to these properties
        Public Overrides Property Enabled() As Boolean
            Get
                Return MyBase.Enabled
            End Get
            Set(ByVal bValue As Boolean)
                ' The event fires only on a real change, with Nothing for its arguments.
                If bValue = MyBase.Enabled Then Exit Property
                MyBase.Enabled = bValue
                RaiseEvent changeEnable(Me, Nothing)
            End Set
        End Property
        Public Overrides Property Visible() As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(ByVal bValue As Boolean)
                If bValue = MyBase.Visible Then Exit Property
                MyBase.Visible = bValue
                RaiseEvent changeVisible(Me, Nothing)
            End Set
        End Property
#End Region
#Region " IPC Properties "
        Public Event changeEnable(ByVal oSender As Object, ByVal eArgs As System.EventArgs)
        Public Event changeValue(ByVal oSender As Object, ByVal eArgs As System.EventArgs)
        Public Event changeVisible(ByVal oSender As Object, ByVal eArgs As System.EventArgs)
#Region " Public Properties "
        Public ReadOnly Property Altered() As Boolean
            Get
                Return bmAltered
            End Get
        End Property
        Public ReadOnly Property Modified() As DateTime
            Get
                Return dmModified
            End Get
        End Property
        Public WriteOnly Property Value() As String
            Set(ByVal sValue As String)
                ' An unchanged value, compared case-sensitively, leaves Modified, Altered and
                ' listeners untouched.
                If smValue.Equals(sValue) Then Exit Property
                smValue = sValue
                dmModified = Now
                ' Altered stays True until the next xmlRead clears it.
                bmAltered = True
                RaiseEvent changeValue(Me, Nothing)
            End Set
        End Property
#End Region
#Region " Private Declarations "
        Private Const XML_ROOT_NODE As String = "parameter"
        Private smValue As String = ""
        Private dmModified As DateTime
        Private bmAltered As Boolean = False
#End Region
#End Region
#Region " IPC Methods "
#Region " Conversion Methods "
        Public Function ToInteger(Optional ByVal iMin As Integer = Integer.MinValue, _
                                  Optional ByVal iMax As Integer = Integer.MaxValue) As Integer
            If Not IsNumeric(smValue) Then Throw New ConversionException("The value [" & smValue.ToString & "] is not numeric and cannot be converted to an integer")
            ' CInt rounds half to even, so "2.5" gives 2 and "3.5" gives 4. A numeric string
            ' beyond the Integer range throws OverflowException rather than ConversionException.
            ToInteger = CInt(smValue)
            ' Both bounds are inclusive, and the defaults span every Integer.
            If (ToInteger < iMin) Or (ToInteger > iMax) Then Throw New conversionException( _
                    "The integer value [" & CStr(ToInteger) & _
                            "] is invalid outside its specified range of " & CStr(iMin) & " and " & CStr(iMax))
        End Function
        ''' <summary>
        ''' Double.MinValue is the most negative double, so the defaults accept every finite value.
        ''' Bounds are inclusive.
        ''' </summary>
        Public Function ToDouble(Optional ByVal dMin As Double = Double.MinValue, _
                                 Optional ByVal dMax As Double = Double.MaxValue) As Double
            If Not IsNumeric(smValue) Then Throw New ConversionException("The value [" & smValue.ToString & "] is not numeric and cannot be converted to a double-precision floating point")
            ToDouble = CDbl(smValue)
            If (ToDouble < dMin) Or (ToDouble > dMax) Then Throw New conversionException( _
                    "The double-precision floating point value [" & CStr(ToDouble) & _
                            "] is invalid outside its specified range of " & CStr(dMin) & " and " & CStr(dMax))
        End Function
        Public Function ToBoolean() As Boolean
            ' CBool accepts "True" or "False" in any case, and numeric text where non-zero is
            ' True. An empty or other string throws InvalidCastException.
            ToBoolean = CBool(smValue)
        End Function
        Public Overrides Function ToString() As String
            ToString = smValue
        End Function
#End Region
#Region " iTestable Methods "
        ''' <summary>
        ''' Method allows for a complete test of a parameter object. It will test
        ''' against the element's numerical (if pertinent) and string values, per
        ''' the entries (if any) of the desired hashtable parameter object. If all
        ''' entries in the hashtable do not match, this method will fail. If the
        ''' hashtable is empty or does not contain useful entries, then this method
        ''' will return a positive value.
        ''' </summary>
        ''' <param name="oPrms">Hashtable reference</param>
        ''' <returns>True if the object's testable properties match all desired
        ''' properties defined in the hashtable parameter object.</returns>
        ''' <remarks>This method recognizes four parameter entries:
        ''' <list type="number">
        ''' <item>"value" contains a string value against which the parameter
        ''' string value will be tested. Case must match.</item>
        ''' <item>"enabled" contains a boolean value against which the parameter
        ''' enable property will be tested.</item>
        ''' <item>"min" contains a numeric value against which the parameter
        ''' value will be tested for a minimum value.</item>
        ''' <item>"max" contains a numeric value against which the parameter
        ''' value will be tested for a maximum value.</item></list></remarks>
        Public Overloads Overrides Function testObj(ByRef oPrms As System.Collections.Hashtable) As Boolean
            ' Starts True and each present key can only clear it, so an empty hashtable passes.
            ' Unrecognized keys are ignored.
            testObj = True
            If oPrms.Contains("value") AndAlso (ToString <> CStr(oPrms.Item("value"))) Then testObj = False
            If oPrms.Contains("enabled") AndAlso (Enabled <> CBool(oPrms.Item("enabled"))) Then testObj = False
            If oPrms.Contains("min") AndAlso (ToDouble(Double.MinValue, Double.MaxValue) < CDbl(oPrms.Item("min"))) Then testObj = False
            If oPrms.Contains("max") AndAlso (ToDouble(Double.MinValue, Double.MaxValue) > CDbl(oPrms.Item("max"))) Then testObj = False
        End Function
#End Region
#Region " XML I/O Methods "
        ''' <summary>
        ''' Method loads data from the XML node reference provided.
        ''' </summary>
        ''' <param name="oNode">Reference to the desired XmlElement parent node.
        ''' </param>
        Public Overrides Sub xmlRead(ByRef oNode As System.Xml.XmlElement)
            ' Value and modified are written straight to the fields, so loading raises no
            ' changeValue event and does not restamp Modified. Altered is cleared once all
            ' children are read. Enabled and Visible go through the overriding setters in the base
            ' read, so those events can fire while loading.
            MyBase.xmlRead(oNode) : Dim smRead As String
            For Each oRead As XmlElement In oNode.SelectNodes("*")
                smRead = oRead.Name.ToLower
                Select Case smRead
                    ' CDate parses with the current culture, so a file written under another
                    ' culture's short date format can misparse or throw. A missing modified
                    ' element leaves the previous time in place.
                    Case "modified" : dmModified = CDate(oRead.InnerText)
                    Case "value" : smValue = oRead.InnerText
                End Select
            Next : bmAltered = False
        End Sub
        ''' <summary>
        ''' Method writes data to the XML node reference provided.
        ''' </summary>
        ''' <param name="xOut">Reference to the parent XmlDocument object</param>
        ''' <returns>XmlElement</returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Function xmlWrite(ByRef xOut As System.Xml.XmlDocument) As System.Xml.XmlElement
            xmlWrite = MyBase.xmlWrite(xOut)
            xmlWrite.AppendChild(xOut.CreateElement("modified"))
            xmlWrite.AppendChild(xOut.CreateElement("value"))
            xmlWrite.Item("value").InnerText = smValue
            ' Short date and short time formats follow the current culture and drop seconds, so a
            ' reload loses sub-minute precision.
            xmlWrite.Item("modified").InnerText = CStr(dmModified.ToShortDateString & " " & dmModified.ToShortTimeString)
        End Function
#End Region
#Region " Construcion & Destruction "
        Public Sub New()
            MyBase.New() : dmModified = Now : Root = XML_ROOT_NODE
        End Sub
        ''' <summary>
        ''' Method assigns the specified ID value for the parameter object upon
        ''' initialization.
        ''' </summary>
        ''' <param name="sID">String object denoting the ID value for the parameter
        ''' object.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal sID As String)
            MyBase.New()
            ID = sID : dmModified = Now : Root = XML_ROOT_NODE
        End Sub
        ''' <summary>
        ''' Method initializes the object with data contained in the specified
        ''' XmlElement object.
        ''' </summary>
        ''' <param name="oNode">Reference to an existing XmlElement object.
        ''' </param>
        ''' <remarks></remarks>
        Public Sub New(ByRef oNode As System.Xml.XmlElement)
            ' The modified time read from the node is replaced by the current time. Root is reset
            ' after the read, so the element is always written back as "parameter" whatever the
            ' node was named.
            MyBase.New() : xmlRead(oNode) : dmModified = Now : Root = XML_ROOT_NODE
        End Sub
#End Region
#End Region
    End Class
    Public Class Limit : Inherits xmlTangible
#Region " IPC Methods "
#End Region
#Region " IPC Properties "
        ''' <summary>
        ''' Setting Text also overwrites the text of Min, Max and Units. The base read assigns Text
        ''' through this override, so a limit's text element reaches its parameters before their own
        ''' elements are read.
        ''' </summary>
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal sValue As String)
                MyBase.Text = sValue
                ' The base initializer sets Text before the constructor has made the parameters,
                ' which start with that same empty text.
                If Me.Min Is Nothing Then Exit Property
                Me.Min.Text = sValue : Me.Max.Text = sValue
                Me.Units.Text = sValue
            End Set
        End Property
        ''' <summary>
        ''' The setter forces the ID to "min" so xmlWrite labels the element and xmlRead can route
        ''' it back here. State, Text, Clone and xmlWrite dereference this property, so it must not
        ''' be left as Nothing.
        ''' </summary>
        Public Property Min() As Parameter
            Get
                Return omMin
            End Get
            Set(ByVal oValue As Parameter)
                omMin = oValue
                If omMin IsNot Nothing Then omMin.ID = "min"
            End Set
        End Property
        Public Property Max() As Parameter
            Get
                Return omMax
            End Get
            Set(ByVal oValue As Parameter)
                omMax = oValue
                If omMax IsNot Nothing Then omMax.ID = "max"
            End Set
        End Property
        Public Property Units() As Parameter
            Get
                Return omUnits
            End Get
            Set(ByVal oValue As Parameter)
                omUnits = oValue
                If omUnits IsNot Nothing Then omUnits.ID = "units"
            End Set
        End Property
        ''' <summary>
        ''' This is the measured value compared by State. It is not written to or read from XML.
        ''' </summary>
        Public Property Value() As Double
            Get
                Return dmValue
            End Get
            Set(ByVal dValue As Double)
                dmValue = dValue
            End Set
        End Property
        ''' <summary>
        ''' A disabled bound is skipped, and enabled bounds are inclusive. With Min "0" and Max
        ''' "10", a Value of 10 is in limits and 10.5 is not. A new Limit has empty, enabled bounds,
        ''' so reading State throws ConversionException until both hold numbers or are disabled.
        ''' </summary>
        Public ReadOnly Property State() As Boolean
            Get
                State = True
                ' Comparisons with a NaN Value are false, so NaN passes both checks and leaves
                ' State True.
                If Min.Enabled AndAlso (Value < Min.ToDouble) Then State = False
                If Max.Enabled AndAlso (Value > Max.ToDouble) Then State = False
            End Get
        End Property
#End Region
#Region " Private Declarations "
        Private Const XML_ROOT_NODE As String = "limit"
        Private Const XML_CHILD_NODE As String = "parameter"
        Private dmValue As Double
        Private omMin, omMax, omUnits As Parameter
#End Region
#Region " iTestable Methods "
        ''' <summary>
        ''' Method allows for a complete test of a limit object. It will test the
        ''' limit's enabled state and limit state against the test states
        ''' specified in the hashtable parameter object if present.
        ''' </summary>
        ''' <param name="oPrms">Hashtable reference</param>
        ''' <returns>True if the object's testable properties match all desired
        ''' properties defined in the hashtable parameter object.</returns>
        ''' <remarks>This method recognizes two parameter entries:
        ''' <list type="number">
        ''' <item>"enabled" contains a boolean value against which the limit's
        ''' enabled state will be tested.</item>
        ''' <item>"inlimits" contains a boolean value against which the limit's
        ''' state will be tested.</item></list></remarks>
        Public Overloads Overrides Function testObj(ByRef oPrms As System.Collections.Hashtable) As Boolean
            testObj = True
            If oPrms.Contains("enabled") AndAlso (Enabled <> CBool(oPrms.Item("enabled"))) Then testObj = False
            If oPrms.Contains("inlimits") AndAlso (State <> CBool(oPrms.Item("inlimits"))) Then testObj = False
        End Function
#End Region
#Region " XML I/O Methods "
        Public Overrides Function Clone() As Object
            Clone = MyBase.MemberwiseClone
            ' Each bound is cloned so the copy does not share Parameter objects with the original.
            ' The setters reassign the fixed IDs.
            CType(Clone, Limit).Min = CType(Min.Clone, Parameter)
            CType(Clone, Limit).Max = CType(Max.Clone, Parameter)
            CType(Clone, Limit).Units = CType(Units.Clone, Parameter)
        End Function
        ''' <summary>
        ''' Method loads element data form the node reference provided.
        ''' </summary>
        ''' <param name="oNode">Reference to the desired XmlElement object</param>
        Public Overloads Overrides Sub xmlRead(ByRef oNode As System.Xml.XmlElement)
            MyBase.xmlRead(oNode)
            Dim smType As String
            For Each oRead As XmlElement In oNode.SelectNodes("*")
                Select Case oRead.Name.ToLower
                    Case XML_CHILD_NODE
                        ' The id is matched case-insensitively. A parameter child without an id
                        ' attribute throws, and any other id is ignored. Because the read goes
                        ' into the existing objects, values absent from the file are kept.
                        smType = oRead.Attributes.GetNamedItem("id").Value.ToLower
                        Select Case smType
                            Case "min" : Me.Min.xmlRead(oRead)
                            Case "max" : Me.Max.xmlRead(oRead)
                            Case "units" : Me.Units.xmlRead(oRead)
                        End Select
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Method writes element data into a newly-created XmlElement objects,
        ''' which is then returned. This function will also assign the child
        ''' node data as an element within the parent node.
        ''' </summary>
        ''' <param name="xOut">Reference to the parent XmlDocument object</param>
        ''' <returns>XmlElement</returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Function xmlWrite(ByRef xOut As System.Xml.XmlDocument) As System.Xml.XmlElement
            xmlWrite = MyBase.xmlWrite(xOut)
            ' All three parameters are always written, in the order min, max, units.
            xmlWrite.AppendChild(Me.Min.xmlWrite(xOut))
            xmlWrite.AppendChild(Me.Max.xmlWrite(xOut))
            xmlWrite.AppendChild(Me.Units.xmlWrite(xOut))
        End Function
#End Region
#Region " Construction & Destruction "
        Public Sub New()
            Min = New Parameter("min")
            Max = New Parameter("max")
            Units = New Parameter("units")
            MyBase.Root = XML_ROOT_NODE
        End Sub
        Public Sub New(ByVal sID As String)
            Min = New Parameter("min")
            Max = New Parameter("max")
            Units = New Parameter("units")
            MyBase.ID = sID
            MyBase.Root = XML_ROOT_NODE
        End Sub
        Public Sub New(ByRef oNode As XmlElement)
            Min = New Parameter("min")
            Max = New Parameter("max")
            Units = New Parameter("units")
            ' The three parameters must exist before this read. The base read assigns Text, which
            ' this class copies into Min, Max and Units, and the child loop reads into them rather
            ' than creating them.
            xmlRead(oNode)
            MyBase.Root = XML_ROOT_NODE
        End Sub

#End Region
    End Class
#End Region
    Public Class Document : Inherits Array : Implements iGenerator
#Region " xmlBase Properties "
        Public ReadOnly Property Handlers() As selreLin.Handlers _
                Implements iGenerator.Handlers
            Get
                Return omHandlers
            End Get
        End Property
#Region " Private Declarations "
        ''' <summary>
        ''' Starts empty. Until a handler is added, any load or save failure throws instead of being
        ''' reported.
        ''' </summary>
        Private omHandlers As New selreLin.Handlers
#End Region
#End Region
#Region " Public Properties "
        Public ReadOnly Property xmlBase() As XmlDocument
            Get
                Return xmBase
            End Get
        End Property
#End Region
#Region " Private Declarations "
        Private xmBase As New XmlDocument
        Private Const XML_ROOT_NODE As String = "document"
#End Region
#Region " IPC Methods "
        ''' <summary>
        ''' Method loads the specified XML document into the collection.
        ''' </summary>
        ''' <param name="sFilename">String representing a valid path and filename
        ''' reference.</param>
        Public Sub xmlLoad(ByVal sFilename As String)
            Dim smXml As String
            Dim inReader As System.IO.StreamReader = Nothing
            Try
                inReader = New System.IO.StreamReader(sFilename)
                smXml = inReader.ReadToEnd
                ' The collection is emptied before parsing, so a malformed file leaves it empty.
                inReader.Close() : Clear() : xmBase.LoadXml(smXml)
                Dim oElem As XmlElement = xmBase.DocumentElement
                MyBase.xmlRead(oElem)
                ' errExists starts True, so the first successful load sends errClear to every
                ' handler.
                If Handlers.errExists Then _
                    Handlers.errClear(XML_ROOT_NODE, "Global settings file [" & sFilename & "] successfully loaded.")
            Catch ioEx As System.IO.IOException
                ' With no handlers registered, errAssert throws, so the failure leaves this method
                ' as a plain Exception. Exceptions outside these two types, such as
                ' UnauthorizedAccessException, reach the last catch.
                Handlers.errAssert(XML_ROOT_NODE, "IO file load exception: " & ioEx.Message)
            Catch xmlEx As System.Xml.XmlException
                Handlers.errAssert(XML_ROOT_NODE, "XML validation exception at line " & _
                CStr(xmlEx.LineNumber) & ", column " & CStr(xmlEx.LinePosition) & _
                        ": " & xmlEx.Message)
            Catch Ex As Exception
                Handlers.errAssert(XML_ROOT_NODE, "Visual Basic runtime error: " & Ex.Message)
            Finally
                If Not inReader Is Nothing Then inReader.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Method saves the collection into the specified XML document file.
        ''' </summary>
        ''' <param name="sFilename">String representing a valid path and filename
        ''' reference.</param>
        Public Sub xmlSave(ByVal sFilename As String)
            Dim anAsmName As System.Reflection.AssemblyName
            Dim anVersion As System.Version
            Dim xwWriter As XmlTextWriter = Nothing
            Try
                ' Update current assembly info for later inlcusion in object text
                anAsmName = System.Reflection.Assembly.GetExecutingAssembly.GetName
                anVersion = anAsmName.Version
                ' Create new writer object to correct file settings and write header info
                xwWriter = New XmlTextWriter(sFilename, System.Text.Encoding.UTF8)
                With xwWriter : .Formatting = Formatting.Indented : .Indentation = 2 : End With
                ' Text is replaced on every save, so any text loaded from a file gives way to this
                ' header.
                MyBase.Text = "XML settings file recorded " & Now.ToShortDateString & " " & Now.ToShortTimeString
                MyBase.Text = MyBase.Text & " by application " & anAsmName.Name
                MyBase.Text = MyBase.Text & " v" & _
                                        anVersion.Major() & "." & anVersion.Minor & "." & _
                                            anVersion.Build & "." & anVersion.Revision
                ' The element is built from xmBase but never appended to it; it is written
                ' straight to the file. WriteStartDocument(False) marks the declaration
                ' standalone="no".
                xwWriter.WriteStartDocument(False) : _
                            MyBase.xmlWrite(xmBase).WriteTo(xwWriter) : xwWriter.Close()
                If Handlers.errExists Then _
                    Handlers.errClear(XML_ROOT_NODE, "Global settings file [" & sFilename & "] successfully saved.")
            Catch ioEx As System.IO.IOException
                Handlers.errAssert(XML_ROOT_NODE, "IO file save exception: " & ioEx.Message)
            Catch xmlEx As System.Xml.XmlException
                Handlers.errAssert(XML_ROOT_NODE, "XML validation exception at line " & _
                CStr(xmlEx.LineNumber) & ", column " & CStr(xmlEx.LinePosition) & _
                        ": " & xmlEx.Message)
            Catch myEx As Exception
                Handlers.errAssert(XML_ROOT_NODE, "Visual Basic runtime error: " & myEx.Message)
            Finally
                If Not xwWriter Is Nothing AndAlso xwWriter.WriteState <> WriteState.Closed Then xwWriter.Close()
            End Try
        End Sub
#End Region
#Region " Construction & Destruction "
        Public Sub New()
            MyBase.New() : MyBase.Root = XML_ROOT_NODE
        End Sub
        Public Sub New(ByVal sID As String)
            MyBase.New(sID) : MyBase.Root = XML_ROOT_NODE
        End Sub
#End Region
    End Class
End Namespace
