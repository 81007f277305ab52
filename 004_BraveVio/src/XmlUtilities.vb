''' <summary>
''' Writes values as child elements of an XmlElement and reads them back with typed parsers that
''' fall back to a caller-supplied default instead of throwing. Every loader finds its child through
''' the private GetNode, which returns Nothing for a missing parent, a blank name or no match. Each
''' typed loader accepts a value only when the matching TryParse succeeds. The array overloads try
''' several names in order and return the first usable value, so one reader can accept more than one
''' element name. Dates are written in a comma-separated form that starts with ADS, and they are
''' read either from that form or from any text that DateTime.TryParse accepts.
''' </summary>
Public Class XmlUtilities

    ''' <summary>
    ''' Creates an element named childname and fills its text from child, so a Nothing child still
    ''' produces an element, just one with no text. Non-string values go through ToString with the
    ''' current culture, which the matching loaders read back: True becomes True for
    ''' Boolean.TryParse, and a Double prints with the decimal separator that Double.TryParse
    ''' expects under that same culture.
    ''' </summary>
    Public Shared Sub AppendChild(ByRef doc As System.Xml.XmlDocument, ByRef parent As System.Xml.XmlElement, ByVal child As Object, ByVal childname As String)
        Dim childnode As System.Xml.XmlElement = doc.CreateElement(childname)
        If (Not child Is Nothing) Then
            If (TypeOf child Is String) Then
                childnode.InnerText = CStr(child)
            Else
                ' A DateTime reaches this branch only when it is passed as Object. A value typed
                ' as DateTime binds to the DateTime overload below and gets the ADS form instead.
                childnode.InnerText = child.ToString()
            End If
        End If
        parent.AppendChild(childnode)
    End Sub

    ''' <summary>
    ''' Shared lookup behind every loader. A Nothing parent or a blank or whitespace name yields
    ''' Nothing, so the caller falls back to its default rather than raising.
    ''' </summary>
    Private Shared Function GetNode(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String) As System.Xml.XmlNode
        If parentnode Is Nothing OrElse String.IsNullOrWhiteSpace(childnodename) Then
            Return Nothing
        End If
        ' SelectSingleNode treats the name as an XPath expression relative to parentnode. A plain
        ' name matches the first direct child with that name, and a path such as Video/Width
        ' reaches deeper. No match returns Nothing, while text that is not valid XPath throws
        ' instead.
        Return parentnode.SelectSingleNode(childnodename)
    End Function

    ''' <summary>
    ''' Returns InnerText even when it is empty, so an empty element yields an empty string rather
    ''' than defaultvalue. Only a missing element gives the default, which is Nothing unless one is
    ''' supplied.
    ''' </summary>
    Public Shared Function LoadElement_String(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As String = Nothing) As String
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        If (child IsNot Nothing) Then
            Return child.InnerText
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Stops at the first name whose element exists, whatever its text, so later names are never
    ''' read once an earlier element is present. A Nothing array, or one with no matching name,
    ''' returns defaultvalue.
    ''' </summary>
    Public Shared Function LoadElement_String(ByRef parentnode As System.Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As String = Nothing) As String
        If (Not childnodenames Is Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                If (child IsNot Nothing) Then
                    Return child.InnerText
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Boolean.TryParse accepts True or False in any letter case, with surrounding spaces allowed.
    ''' Text such as 1 or yes fails and returns defaultvalue.
    ''' </summary>
    Public Shared Function LoadElement_Boolean(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As Boolean = False) As Boolean
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        Dim value As Boolean
        If (Not child Is Nothing AndAlso Boolean.TryParse(child.InnerText, value)) Then
            Return value
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Unlike the string overload, an element whose text does not parse is skipped and the next
    ''' name is tried. The default is returned only when no name gives a parseable value, and the
    ''' same skip-on-bad-text rule holds in every typed array overload below.
    ''' </summary>
    Public Shared Function LoadElement_Boolean(ByRef parentnode As System.Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As Boolean = False) As Boolean
        If (Not childnodenames Is Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                Dim value As Boolean
                If (Not child Is Nothing AndAlso Boolean.TryParse(child.InnerText, value)) Then
                    Return value
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Byte.TryParse rejects negative values and values above 255, so text such as 300 or -1
    ''' returns defaultvalue rather than wrapping.
    ''' </summary>
    Public Shared Function LoadElement_Byte(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As Byte = 0) As Byte
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        Dim value As Byte
        If (Not child Is Nothing AndAlso Byte.TryParse(child.InnerText, value)) Then
            Return value
        End If
        Return defaultvalue
    End Function

    Public Shared Function LoadElement_Byte(ByRef parentnode As System.Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As Byte = 0) As Byte
        If (Not childnodenames Is Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                Dim value As Byte
                If (Not child Is Nothing AndAlso Byte.TryParse(child.InnerText, value)) Then
                    Return value
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' The accepted range is -128 to 127. Text such as 200 fails and yields defaultvalue instead of
    ''' wrapping to a negative number.
    ''' </summary>
    Public Shared Function LoadElement_SByte(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As SByte = 0) As SByte
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        Dim value As SByte
        If (Not child Is Nothing AndAlso SByte.TryParse(child.InnerText, value)) Then
            Return value
        End If
        Return defaultvalue
    End Function

    Public Shared Function LoadElement_SByte(ByRef parentnode As System.Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As SByte = 0) As SByte
        If (Not childnodenames Is Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                Dim value As SByte
                If (Not child Is Nothing AndAlso SByte.TryParse(child.InnerText, value)) Then
                    Return value
                End If
            Next
        End If
        Return defaultvalue
    End Function


    ''' <summary>
    ''' The integer TryParse calls use the current culture and integer style. Leading and trailing
    ''' whitespace and a leading sign are allowed, but a decimal point or group separator, as in 1.5
    ''' or 1,000, fails.
    ''' </summary>
    Public Shared Function LoadElement_Short(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As Short = 0) As Short
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        Dim value As Short
        If (Not child Is Nothing AndAlso Short.TryParse(child.InnerText, value)) Then
            Return value
        End If
        Return defaultvalue
    End Function

    Public Shared Function LoadElement_Short(ByRef parentnode As System.Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As Short = 0) As Short
        If (Not childnodenames Is Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                Dim value As Short
                If (Not child Is Nothing AndAlso Short.TryParse(child.InnerText, value)) Then
                    Return value
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Negative text such as -5 fails and returns defaultvalue; 65535 is the largest value
    ''' accepted.
    ''' </summary>
    Public Shared Function LoadElement_UShort(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As UShort = 0) As UShort
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        Dim value As UShort
        If (Not child Is Nothing AndAlso UShort.TryParse(child.InnerText, value)) Then
            Return value
        End If
        Return defaultvalue
    End Function

    Public Shared Function LoadElement_UShort(ByRef parentnode As System.Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As UShort = 0) As UShort
        If (Not childnodenames Is Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                Dim value As UShort
                If (Not child Is Nothing AndAlso UShort.TryParse(child.InnerText, value)) Then
                    Return value
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' A value outside the Int32 range, such as 3000000000, fails TryParse and returns
    ''' defaultvalue, although LoadElement_UInteger accepts that same text.
    ''' </summary>
    Public Shared Function LoadElement_Integer(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As Integer = 0) As Integer
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        Dim value As Integer
        If (Not child Is Nothing AndAlso Integer.TryParse(child.InnerText, value)) Then
            Return value
        End If
        Return defaultvalue
    End Function

    Public Shared Function LoadElement_Integer(ByRef parentnode As System.Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As Integer = 0) As Integer
        If (Not childnodenames Is Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                Dim value As Integer
                If (Not child Is Nothing AndAlso Integer.TryParse(child.InnerText, value)) Then
                    Return value
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' As with the other unsigned loaders, negative text returns defaultvalue; the upper bound is
    ''' 4294967295.
    ''' </summary>
    Public Shared Function LoadElement_UInteger(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As UInteger = 0) As UInteger
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        Dim value As UInteger
        If (Not child Is Nothing AndAlso UInteger.TryParse(child.InnerText, value)) Then
            Return value
        End If
        Return defaultvalue
    End Function

    Public Shared Function LoadElement_UInteger(ByRef parentnode As System.Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As UInteger = 0) As UInteger
        If (Not childnodenames Is Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                Dim value As UInteger
                If (Not child Is Nothing AndAlso UInteger.TryParse(child.InnerText, value)) Then
                    Return value
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' The default is NaN rather than zero, so a caller can tell a missing or unparsable element
    ''' from a stored 0 by testing Single.IsNaN on the result.
    ''' </summary>
    Public Shared Function LoadElement_Single(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As Single = Single.NaN) As Single
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        Dim value As Single
        ' Single.TryParse reads the current culture's decimal separator, the same one ToString
        ' used in AppendChild, so values round-trip only while the culture stays the same.
        If (Not child Is Nothing AndAlso Single.TryParse(child.InnerText, value)) Then
            Return value
        End If
        Return defaultvalue
    End Function

    Public Shared Function LoadElement_Single(ByRef parentnode As System.Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As Single = Single.NaN) As Single
        If (Not childnodenames Is Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                Dim value As Single
                If (Not child Is Nothing AndAlso Single.TryParse(child.InnerText, value)) Then
                    Return value
                End If
            Next
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Also defaults to NaN. Because NaN never equals itself, checks against this default must use
    ''' Double.IsNaN rather than =.
    ''' </summary>
    Public Shared Function LoadElement_Double(ByRef parentnode As System.Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As Double = Double.NaN) As Double
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        Dim value As Double
        If (Not child Is Nothing AndAlso Double.TryParse(child.InnerText, value)) Then
            Return value
        End If
        Return defaultvalue
    End Function

    Public Shared Function LoadElement_Double(ByRef parentnode As System.Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As Double = Double.NaN) As Double
        If (Not childnodenames Is Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                Dim value As Double
                If (Not child Is Nothing AndAlso Double.TryParse(child.InnerText, value)) Then
                    Return value
                End If
            Next
        End If
        Return defaultvalue
    End Function


    ''' <summary>
    ''' Writes ADS followed by year, month, day, hour, minute and second, separated by commas, each
    ''' as a plain unpadded number, so month 3 is written as 3. Milliseconds and the DateTime Kind
    ''' are not kept, and the text does not depend on culture.
    ''' </summary>
    Public Shared Sub AppendChild(ByRef doc As System.Xml.XmlDocument, ByRef parent As System.Xml.XmlElement, ByVal childdate As DateTime, ByVal childname As String)
        Dim childnode As System.Xml.XmlElement = doc.CreateElement(childname)
        Dim datestr As String = "ADS,"
        datestr &= childdate.Year.ToString()
        datestr &= ","
        datestr &= childdate.Month.ToString()
        datestr &= ","
        datestr &= childdate.Day.ToString()
        datestr &= ","
        datestr &= childdate.Hour.ToString()
        datestr &= ","
        datestr &= childdate.Minute.ToString()
        datestr &= ","
        datestr &= childdate.Second.ToString()
        childnode.InnerText = datestr
        parent.AppendChild(childnode)
    End Sub

    ''' <summary>
    ''' A defaultvalue of Nothing is DateTime.MinValue for this structure type, which callers can
    ''' compare against to detect failure.
    ''' </summary>
    Public Shared Function LoadElement_Date(ByRef parentnode As Xml.XmlElement, ByVal childnodename As String, Optional ByVal defaultvalue As DateTime = Nothing) As DateTime
        Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
        If (child IsNot Nothing) Then
            Dim value As DateTime
            ' Text starting with ADS is read as the form AppendChild writes. Anything else goes to
            ' DateTime.TryParse, which uses the current culture.
            If (Not String.IsNullOrWhiteSpace(child.InnerText) AndAlso child.InnerText.Length >= 3 AndAlso child.InnerText.Substring(0, 3) = "ADS") Then
                Try
                    ' A well-formed stamp splits into seven parts, at indexes 0 to 6. With fewer
                    ' parts, reading str(6) throws IndexOutOfRangeException and the Catch returns
                    ' defaultvalue; any extra parts are ignored.
                    Dim str() As String = child.InnerText.Split(","c)
                    Dim year As Integer
                    ' A field that fails to parse leaves 0 rather than stopping here, so the check
                    ' happens in the constructor. A zero year, month or day makes New DateTime
                    ' throw ArgumentOutOfRangeException, which is caught below, while a zero hour,
                    ' minute or second is accepted silently.
                    Integer.TryParse(str(1), year)
                    Dim month As Integer
                    Integer.TryParse(str(2), month)
                    Dim day As Integer
                    Integer.TryParse(str(3), day)
                    Dim hour As Integer
                    Integer.TryParse(str(4), hour)
                    Dim minute As Integer
                    Integer.TryParse(str(5), minute)
                    Dim second As Integer
                    Integer.TryParse(str(6), second)
                    ' Out-of-range fields such as month 13 or hour 24 also throw here and end in
                    ' defaultvalue.
                    value = New DateTime(year, month, day, hour, minute, second)
                    Return value
                Catch ex As Exception
                    Return defaultvalue
                End Try
            Else
                If (DateTime.TryParse(child.InnerText, value)) Then
                    Return value
                End If
            End If
        End If
        Return defaultvalue
    End Function

    ''' <summary>
    ''' Applies the single-name date rules to each name in turn and returns the first date that
    ''' comes out valid, or defaultvalue when none does.
    ''' </summary>
    Public Shared Function LoadElement_Date(ByRef parentnode As Xml.XmlElement, ByVal childnodenames() As String, Optional ByVal defaultvalue As DateTime = Nothing) As DateTime
        If (childnodenames IsNot Nothing) Then
            For Each childnodename As String In childnodenames
                Dim child As Xml.XmlNode = GetNode(parentnode, childnodename)
                If (child IsNot Nothing) Then
                    Dim value As DateTime
                    If (Not String.IsNullOrWhiteSpace(child.InnerText) AndAlso child.InnerText.Length >= 3 AndAlso child.InnerText.Substring(0, 3) = "ADS") Then
                        Try
                            Dim str() As String = child.InnerText.Split(","c)
                            Dim year As Integer
                            Integer.TryParse(str(1), year)
                            Dim month As Integer
                            Integer.TryParse(str(2), month)
                            Dim day As Integer
                            Integer.TryParse(str(3), day)
                            Dim hour As Integer
                            Integer.TryParse(str(4), hour)
                            Dim minute As Integer
                            Integer.TryParse(str(5), minute)
                            Dim second As Integer
                            Integer.TryParse(str(6), second)
                            value = New DateTime(year, month, day, hour, minute, second)
                            Return value
                        Catch ex As Exception
                            ' A malformed ADS stamp moves on to the next name, as text that fails
                            ' DateTime.TryParse does.
                        End Try
                    Else
                        If (DateTime.TryParse(child.InnerText, value)) Then
                            Return value
                        End If
                    End If

                End If
            Next
        End If
        Return defaultvalue
    End Function

End Class
