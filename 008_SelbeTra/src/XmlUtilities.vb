Imports System.Globalization
Imports System.Xml

''' <summary>
''' Shared helpers that write typed values as child elements and read them back. The loaders return
''' defaultvalue for a missing node or unreadable text instead of throwing. Each loader also has an
''' overload that takes several names in priority order.
''' </summary>
Public Class XmlUtilities
    ''' <summary>
    ''' Gets the first occuring node that matches the name given
    ''' </summary>
    Private Shared Function GetNode(ByRef parentnode As XmlElement, childnodename As String) As XmlNode
        ' Nothing is returned for a Nothing parent or a blank name, and every loader turns that
        ' into its defaultvalue.
        If parentnode Is Nothing OrElse String.IsNullOrWhiteSpace(childnodename) Then Return Nothing
        Dim node As XmlNode
        ' The name is evaluated as an XPath expression relative to parentnode. A plain name
        ' therefore matches only direct children without a namespace, and the first one in
        ' document order wins. Text that is not valid XPath throws XPathException instead of
        ' leading to the default.
        node = parentnode.SelectSingleNode(childnodename)
        Return node
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified boolean value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="child">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As Boolean, childname As String)
        Dim childelement As XmlElement
        ' doc must be the document that owns parent, otherwise parent.AppendChild throws
        ' ArgumentException. childname must be a valid XML name, otherwise CreateElement throws
        ' XmlException.
        childelement = doc.CreateElement(childname)
        ' Boolean.ToString writes "True" or "False", which Boolean.TryParse reads back without
        ' regard to case.
        childelement.InnerText = child.ToString()
        ' The new element goes after any existing children, and an existing element of the same
        ' name is not replaced. The loaders read only the first match, so a repeated write leaves
        ' the older value in effect.
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the boolean value associated with the given childname (if the given child-value can be parsed to boolean).
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found or its value cannot be parsed as boolean.</param>
    Public Shared Function LoadElement_Boolean(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As Boolean = False) As Boolean
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            Dim value As Boolean
            Dim success As Boolean
            ' Surrounding whitespace is ignored. Empty text, "1", "yes" or anything else other
            ' than true or false yields defaultvalue.
            success = Boolean.TryParse(node.InnerText, value)
            If success = True Then
                Return value
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Returns the boolean value associated with the given childname (if the given child-value can be parsed to boolean). In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first to be parsed successfully will be returned.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found or their value cannot be parsed as boolean.</param>
    Public Shared Function LoadElement_Boolean(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As Boolean = False) As Boolean
        If childnodenames IsNot Nothing Then
            ' Names are tried in array order. A node that exists but cannot be parsed does not end
            ' the search, and the next name is tried. A Nothing array, Nothing or blank entries,
            ' or names that match no node all lead to defaultvalue.
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    Dim value As Boolean
                    Dim success As Boolean
                    success = Boolean.TryParse(node.InnerText, value)
                    If success = True Then
                        Return value
                    End If
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified byte value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="child">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As Byte, childname As String)
        Dim childelement As XmlElement
        childelement = doc.CreateElement(childname)
        ' The invariant culture keeps the digits independent of regional settings and matches the
        ' culture used by the loaders.
        childelement.InnerText = child.ToString(CultureInfo.InvariantCulture)
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the byte value associated with the given childname (if the given child-value can be parsed to Byte).
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found or its value cannot be parsed as Byte.</param>
    Public Shared Function LoadElement_Byte(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As Byte = Nothing) As Byte
        ' The optional default Nothing is 0 for numeric types, so a missing element and a stored 0
        ' return the same value.
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            Dim value As Byte
            Dim success As Boolean
            ' NumberStyles.Any with the invariant culture also accepts surrounding whitespace, a
            ' sign, parentheses, thousands commas, a decimal point with zero fraction and an
            ' exponent, as long as the result is a whole number in range. For example, "2e2" gives
            ' 200 and "12.0" gives 12, while "1.5", "256" or "-1" fail and yield defaultvalue.
            success = Byte.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
            If success = True Then
                Return value
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Returns the byte value associated with the given childname (if the given child-value can be parsed to Byte). In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first to be parsed successfully will be returned.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found or their value cannot be parsed as Byte.</param>
    Public Shared Function LoadElement_Byte(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As Byte = Nothing) As Byte
        If childnodenames IsNot Nothing Then
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    Dim value As Byte
                    Dim success As Boolean
                    success = Byte.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
                    If success = True Then
                        Return value
                    End If
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified sbyte value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="child">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As SByte, childname As String)
        Dim childelement As XmlElement
        childelement = doc.CreateElement(childname)
        childelement.InnerText = child.ToString(CultureInfo.InvariantCulture)
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the sbyte value associated with the given childname (if the given child-value can be parsed to SByte).
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found or its value cannot be parsed as SByte.</param>
    Public Shared Function LoadElement_SByte(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As SByte = Nothing) As SByte
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            Dim value As SByte
            Dim success As Boolean
            ' The rules are the same as for Byte, with the range -128 to 127. For example, "(5)"
            ' gives -5 and "128" fails.
            success = SByte.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
            If success = True Then
                Return value
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Returns the sbyte value associated with the given childname (if the given child-value can be parsed to SByte). In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first to be parsed successfully will be returned.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found or their value cannot be parsed as SByte.</param>
    Public Shared Function LoadElement_SByte(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As SByte = Nothing) As SByte
        If childnodenames IsNot Nothing Then
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    Dim value As SByte
                    Dim success As Boolean
                    success = SByte.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
                    If success = True Then
                        Return value
                    End If
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified short value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="child">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As Short, childname As String)
        Dim childelement As XmlElement
        childelement = doc.CreateElement(childname)
        childelement.InnerText = child.ToString(CultureInfo.InvariantCulture)
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the short value associated with the given childname (if the given child-value can be parsed to Short).
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found or its value cannot be parsed as Short.</param>
    Public Shared Function LoadElement_Short(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As Short = Nothing) As Short
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            Dim value As Short
            Dim success As Boolean
            ' The rules are the same as for Byte, with the range -32768 to 32767. For example,
            ' "1,000" gives 1000.
            success = Short.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
            If success = True Then
                Return value
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Returns the short value associated with the given childname (if the given child-value can be parsed to Short). In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first to be parsed successfully will be returned.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found or their value cannot be parsed as Short.</param>
    Public Shared Function LoadElement_Short(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As Short = Nothing) As Short
        If childnodenames IsNot Nothing Then
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    Dim value As Short
                    Dim success As Boolean
                    success = Short.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
                    If success = True Then
                        Return value
                    End If
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified ushort value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="child">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As UShort, childname As String)
        Dim childelement As XmlElement
        childelement = doc.CreateElement(childname)
        childelement.InnerText = child.ToString(CultureInfo.InvariantCulture)
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the ushort value associated with the given childname (if the given child-value can be parsed to UShort).
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found or its value cannot be parsed as UShort.</param>
    Public Shared Function LoadElement_UShort(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As UShort = Nothing) As UShort
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            Dim value As UShort
            Dim success As Boolean
            ' The rules are the same as for Byte, with the range 0 to 65535. A negative value such
            ' as "-1" fails, while "-0" gives 0.
            success = UShort.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
            If success = True Then
                Return value
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Returns the ushort value associated with the given childname (if the given child-value can be parsed to UShort). In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first to be parsed successfully will be returned.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found or their value cannot be parsed as UShort.</param>
    Public Shared Function LoadElement_UShort(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As UShort = Nothing) As UShort
        If childnodenames IsNot Nothing Then
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    Dim value As UShort
                    Dim success As Boolean
                    success = UShort.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
                    If success = True Then
                        Return value
                    End If
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified integer value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="child">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As Integer, childname As String)
        Dim childelement As XmlElement
        childelement = doc.CreateElement(childname)
        childelement.InnerText = child.ToString(CultureInfo.InvariantCulture)
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the integer value associated with the given childname (if the given child-value can be parsed to Integer).
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found or its value cannot be parsed as Integer.</param>
    Public Shared Function LoadElement_Integer(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As Integer = Nothing) As Integer
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            Dim value As Integer
            Dim success As Boolean
            ' The rules are the same as for Byte, with the range of a 32-bit signed integer. Text
            ' such as "3000000000" fails and yields defaultvalue.
            success = Integer.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
            If success = True Then
                Return value
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Returns the integer value associated with the given childname (if the given child-value can be parsed to Integer). In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first to be parsed successfully will be returned.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found or their value cannot be parsed as Integer.</param>
    Public Shared Function LoadElement_Integer(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As Integer = Nothing) As Integer
        If childnodenames IsNot Nothing Then
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    Dim value As Integer
                    Dim success As Boolean
                    success = Integer.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
                    If success = True Then
                        Return value
                    End If
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified uinteger value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="child">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As UInteger, childname As String)
        Dim childelement As XmlElement
        childelement = doc.CreateElement(childname)
        childelement.InnerText = child.ToString(CultureInfo.InvariantCulture)
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the uinteger value associated with the given childname (if the given child-value can be parsed to UInteger).
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found or its value cannot be parsed as UInteger.</param>
    Public Shared Function LoadElement_UInteger(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As UInteger = Nothing) As UInteger
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            Dim value As UInteger
            Dim success As Boolean
            ' The rules are the same as for Byte, with the range 0 to 4294967295. Negative values
            ' fail.
            success = UInteger.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
            If success = True Then
                Return value
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Returns the uinteger value associated with the given childname (if the given child-value can be parsed to UInteger). In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first to be parsed successfully will be returned.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found or their value cannot be parsed as UInteger.</param>
    Public Shared Function LoadElement_UInteger(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As UInteger = Nothing) As UInteger
        If childnodenames IsNot Nothing Then
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    Dim value As UInteger
                    Dim success As Boolean
                    success = UInteger.TryParse(node.InnerText, NumberStyles.Any, CultureInfo.InvariantCulture, value)
                    If success = True Then
                        Return value
                    End If
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified single value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="child">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As Single, childname As String)
        Dim childelement As XmlElement
        childelement = doc.CreateElement(childname)
        ' The invariant culture always writes a period as the decimal separator, so the text
        ' passes through KeepLastSeparator unchanged when loaded.
        childelement.InnerText = child.ToString(CultureInfo.InvariantCulture)
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the single value associated with the given childname (if the given child-value can be parsed to Single).
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found or its value cannot be parsed as Single.</param>
    Public Shared Function LoadElement_Single(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As Single = Single.NaN) As Single
        ' The default of NaN lets callers tell a missing or unreadable value apart from a stored 0
        ' by using Single.IsNaN.
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            Dim value As Single
            Dim stringvalue As String
            stringvalue = node.InnerText
            ' A local copy of the text is normalised, so the node itself is not changed. Text like
            ' "3,75" reads as 3.75. Text written by AppendChild already uses a period and passes
            ' through unchanged. After this call no commas remain, so the thousands grouping
            ' allowed by NumberStyles.Any never applies.
            KeepLastSeparator(stringvalue)
            Dim success As Boolean
            ' The invariant culture accepts "NaN", "Infinity" and "-Infinity", which are the
            ' strings AppendChild writes for those values. On this framework, text beyond the
            ' Single range, such as "1e40", fails and yields defaultvalue.
            success = Single.TryParse(stringvalue, NumberStyles.Any, CultureInfo.InvariantCulture, value)
            If success = True Then
                Return value
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Returns the single value associated with the given childname (if the given child-value can be parsed to Single). In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first to be parsed successfully will be returned.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found or their value cannot be parsed as Single.</param>
    Public Shared Function LoadElement_Single(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As Single = Single.NaN) As Single
        If childnodenames IsNot Nothing Then
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    Dim value As Single
                    Dim stringvalue As String
                    stringvalue = node.InnerText
                    ' The separator handling and range rules are the same as in the single-name
                    ' overload, applied to each candidate in turn.
                    KeepLastSeparator(stringvalue)
                    Dim success As Boolean
                    success = Single.TryParse(stringvalue, NumberStyles.Any, CultureInfo.InvariantCulture, value)
                    If success = True Then
                        Return value
                    End If
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified double value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="child">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As Double, childname As String)
        Dim childelement As XmlElement
        childelement = doc.CreateElement(childname)
        childelement.InnerText = child.ToString(CultureInfo.InvariantCulture)
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the double value associated with the given childname (if the given child-value can be parsed to Double).
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found or its value cannot be parsed as Double.</param>
    Public Shared Function LoadElement_Double(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As Double = Double.NaN) As Double
        ' The default of NaN lets callers tell a missing or unreadable value apart from a stored 0
        ' by using Double.IsNaN.
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            Dim value As Double
            Dim stringvalue As String
            stringvalue = node.InnerText
            KeepLastSeparator(stringvalue)
            Dim success As Boolean
            ' The same separator handling applies as for Single. On this framework, text beyond
            ' the Double range, such as "1e400", fails and yields defaultvalue.
            success = Double.TryParse(stringvalue, NumberStyles.Any, CultureInfo.InvariantCulture, value)
            If success = True Then
                Return value
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Returns the double value associated with the given childname (if the given child-value can be parsed to Double). In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first to be parsed successfully will be returned.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found or their value cannot be parsed as Double.</param>
    Public Shared Function LoadElement_Double(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As Double = Double.NaN) As Double
        If childnodenames IsNot Nothing Then
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    Dim value As Double
                    Dim stringvalue As String
                    stringvalue = node.InnerText
                    KeepLastSeparator(stringvalue)
                    Dim success As Boolean
                    success = Double.TryParse(stringvalue, NumberStyles.Any, CultureInfo.InvariantCulture, value)
                    If success = True Then
                        Return value
                    End If
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified date value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="childdate">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, childdate As Date, childname As String)
        Dim childelement As XmlElement
        childelement = doc.CreateElement(childname)
        ' The date is written as "ADS,year,month,day,hour,minute,second" with no zero padding.
        ' Reading this form back does not depend on regional date formats. Milliseconds and the
        ' DateTimeKind are not stored, so a round trip truncates to whole seconds and loses the
        ' kind.
        Dim str As String
        str = "ADS,"
        str &= childdate.Year.ToString
        str &= ","
        str &= childdate.Month.ToString
        str &= ","
        str &= childdate.Day.ToString
        str &= ","
        str &= childdate.Hour.ToString
        str &= ","
        str &= childdate.Minute.ToString
        str &= ","
        str &= childdate.Second.ToString
        childelement.InnerText = str
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the date value associated with the given childname (if the given child-value can be parsed to Date).
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found or its value cannot be parsed as Date.</param>
    Public Shared Function LoadElement_Date(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As Date = Nothing) As Date
        ' The optional default Nothing is Date.MinValue, so a missing or unreadable date comes
        ' back as that value unless the caller passes another.
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            ' Only text that begins exactly with the upper-case prefix "ADS" takes the custom
            ' path, which is the form written by the Date overload of AppendChild. Everything
            ' else, including text with whitespace before the prefix, goes to Date.TryParse.
            If String.IsNullOrWhiteSpace(node.InnerText) = False AndAlso node.InnerText.Length >= 3 AndAlso node.InnerText.Substring(0, 3) = "ADS" Then
                Try
                    ' Field 0 is the prefix, and fields 1 to 6 are year, month, day, hour, minute
                    ' and second. With fewer than seven fields the indexing throws
                    ' IndexOutOfRangeException, which the Catch turns into defaultvalue. Fields
                    ' after the seventh are ignored.
                    Dim datetimestring() As String = node.InnerText.Split(","c)
                    Dim year As Integer
                    ' The TryParse results are not checked, so an unreadable field counts as 0. A
                    ' zero year, month or day makes the Date constructor throw, which yields
                    ' defaultvalue. A zero hour, minute or second is accepted without notice.
                    Integer.TryParse(datetimestring(1), year)
                    Dim month As Integer
                    Integer.TryParse(datetimestring(2), month)
                    Dim day As Integer
                    Integer.TryParse(datetimestring(3), day)
                    Dim hour As Integer
                    Integer.TryParse(datetimestring(4), hour)
                    Dim minute As Integer
                    Integer.TryParse(datetimestring(5), minute)
                    Dim second As Integer
                    Integer.TryParse(datetimestring(6), second)
                    ' Out-of-range parts, such as month 13 or day 31 in a 30-day month, throw
                    ' ArgumentOutOfRangeException and end in the Catch. The result has
                    ' DateTimeKind.Unspecified and no milliseconds.
                    Return New Date(year, month, day, hour, minute, second)
                Catch ex As Exception
                    Return defaultvalue
                End Try
            Else
                Dim value As Date
                Dim success As Boolean
                ' Text without the prefix is read with the current culture of the thread. The same
                ' text can therefore give a different date, or fail, under other regional
                ' settings.
                success = Date.TryParse(node.InnerText, value)
                If success = True Then
                    Return value
                End If
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Returns the date value associated with the given childname (if the given child-value can be parsed to Date). In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first to be parsed successfully will be returned.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found or their value cannot be parsed as Date.</param>
    Public Shared Function LoadElement_Date(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As Date = Nothing) As Date
        If childnodenames IsNot Nothing Then
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    If String.IsNullOrWhiteSpace(node.InnerText) = False AndAlso node.InnerText.Length >= 3 AndAlso node.InnerText.Substring(0, 3) = "ADS" Then
                        Try
                            Dim datetimestring() As String = node.InnerText.Split(","c)
                            Dim year As Integer
                            ' The field order and the zero rule are the same as in the single-name
                            ' overload.
                            Integer.TryParse(datetimestring(1), year)
                            Dim month As Integer
                            Integer.TryParse(datetimestring(2), month)
                            Dim day As Integer
                            Integer.TryParse(datetimestring(3), day)
                            Dim hour As Integer
                            Integer.TryParse(datetimestring(4), hour)
                            Dim minute As Integer
                            Integer.TryParse(datetimestring(5), minute)
                            Dim second As Integer
                            Integer.TryParse(datetimestring(6), second)
                            Return New Date(year, month, day, hour, minute, second)
                        Catch ex As Exception
                            ' An unreadable prefixed value falls through to the next name, as an
                            ' unreadable value without the prefix does.
                        End Try
                    Else
                        Dim value As Date
                        Dim success As Boolean
                        success = Date.TryParse(node.InnerText, value)
                        If success = True Then
                            Return value
                        End If
                    End If
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Creates a new Child-Element from the specified object value and appends it as child to the given parent-element.
    ''' </summary>
    ''' <param name="doc">XmlDocument that the parentnode belongs to and that is used to create the Childelement.</param>
    ''' <param name="parent">The element that the newly created Childelement will be added to.</param>
    ''' <param name="child">The value of interest.</param>
    ''' <param name="childname">Name that the newly created Element will have.</param>
    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As Object, childname As String)
        Dim childelement As XmlElement
        childelement = doc.CreateElement(childname)
        ' A Nothing value still produces an empty element. LoadElement_String then reads it back
        ' as an empty string rather than its defaultvalue.
        If child IsNot Nothing Then
            If TypeOf child Is String Then
                ' Strings are stored verbatim. Setting InnerText escapes markup characters such as
                ' < and &, so they read back unchanged.
                childelement.InnerText = CStr(child)
            Else
                ' Values without a more specific overload are written through their own ToString,
                ' which for many types follows the current culture.
                childelement.InnerText = child.ToString()
            End If
        End If
        parent.AppendChild(childelement)
    End Sub

    ''' <summary>
    ''' Returns the string value associated with the given childname.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnode is searched.</param>
    ''' <param name="childnodename">Name of the (child-)node whose value is of interest.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Node cannot be found.</param>
    Public Shared Function LoadElement_String(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As String = Nothing) As String
        Dim node As XmlNode
        node = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            ' InnerText joins the text of all descendants. An element that is present but empty
            ' gives an empty string, not defaultvalue.
            Return node.InnerText
        Else
            Return defaultvalue
        End If
    End Function

    ''' <summary>
    ''' Returns the string value associated with the given childname. In case that there is more than one Childnode with the given name, all will be checked (in the given order) and the first one to be found will be used.
    ''' </summary>
    ''' <param name="parentnode">The element in whose children the childnodes are searched.</param>
    ''' <param name="childnodenames">Names of (child-)nodes whose value is of interest, ordered by priority.</param>
    ''' <param name="defaultvalue">Optional. The default value that will be returned in case that the requested Nodes cannot be found.</param>
    Public Shared Function LoadElement_String(ByRef parentnode As XmlElement, childnodenames() As String, Optional defaultvalue As String = Nothing) As String
        If childnodenames IsNot Nothing Then
            For Each childnodename In childnodenames
                Dim node As XmlNode
                node = GetNode(parentnode, childnodename)
                If node IsNot Nothing Then
                    ' The first name that exists wins, even when its text is empty.
                    Return node.InnerText
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Replaces all commas with periods and keeps only the last occuring period as decimal separator. Intended to avoid problems stemming from differences in the number format of localization settings (e.g. German decimal comma).
    ''' </summary>
    ''' <param name="strvalue">The string that is normalized in place.</param>
    Public Shared Sub KeepLastSeparator(ByRef strvalue As String)
        ' Nothing, empty or whitespace-only input is left unchanged. Because the parameter is
        ' ByRef, the caller's variable receives the normalised text.
        If Not String.IsNullOrWhiteSpace(strvalue) Then
            If strvalue.Contains(",") Then
                ' Commas and periods are treated alike, so a comma used as a thousands separator
                ' also becomes the decimal point. For example, "1,234" ends as "1.234", which is
                ' 1.234 and not 1234.
                strvalue = strvalue.Replace(",", ".")
            End If
            If strvalue.Contains(".") Then
                Dim charpos As Integer
                charpos = strvalue.LastIndexOf(".")
                Dim integerpart As String
                integerpart = ""
                ' When the last period sits at index 0, as in ".5", there is nothing before it and
                ' the text stays ".5".
                If charpos > 0 Then integerpart = strvalue.Substring(0, charpos)
                strvalue = integerpart.Replace(".", "") & strvalue.Substring(charpos)
            End If
        End If
    End Sub
End Class
