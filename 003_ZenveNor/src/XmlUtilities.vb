' Writes values as child elements of an XML element and reads them back with fallbacks. Each
' reader looks up a child by an XPath relative to the parent and returns the caller's default when
' the element is missing or, for typed values, its text does not parse. Overloads taking an array
' of names try them in order and return the first usable value. Dates are written in a
' comma-separated form starting with ADS, which LoadElement_Date recognises before falling back to
' ordinary date parsing.
Imports System.Xml

Friend Class XmlUtilities


    ''' <summary>
    ''' Nothing produces an empty element. Other values use ToString, which for numbers follows the
    ''' current culture, as does LoadElement_Double, so numbers round-trip only under the same
    ''' culture. Date arguments bind to the Date overload below.
    ''' </summary>
    Friend Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, child As Object, childname As String)

        Dim newChild As XmlElement = doc.CreateElement(childname)
        If child IsNot Nothing Then
            If (TypeOf child Is String) Then
                newChild.InnerText = CStr(child)
            Else
                newChild.InnerText = child.ToString
            End If
        End If
        parent.AppendChild(newChild)

    End Sub

    Public Shared Sub AppendChild(ByRef doc As XmlDocument, ByRef parent As XmlElement, childdate As Date, childname As String)

        Dim newChild As XmlElement = doc.CreateElement(childname)
        ' Fields are written without zero padding as year, month, day, hour, minute and second,
        ' making seven comma-separated parts counting the ADS tag. Fractions of a second are
        ' dropped, and the value read back has Kind Unspecified whatever Kind was written.
        Dim xmlstring As String = "ADS,"
        xmlstring = xmlstring & childdate.Year.ToString & ","
        xmlstring = xmlstring & childdate.Month.ToString & ","
        xmlstring = xmlstring & childdate.Day.ToString & ","
        xmlstring = xmlstring & childdate.Hour.ToString & ","
        xmlstring = xmlstring & childdate.Minute.ToString & ","
        xmlstring = xmlstring & childdate.Second.ToString
        newChild.InnerText = xmlstring
        parent.AppendChild(newChild)

    End Sub

    Private Shared Function GetNode(ByRef parentnode As XmlElement, childnodename As String) As XmlNode

        ' A missing parent or blank name gives Nothing, which every reader turns into its default.
        If parentnode Is Nothing OrElse String.IsNullOrWhiteSpace(childnodename) Then Return Nothing
        Return parentnode.SelectSingleNode(childnodename)

    End Function

    Friend Shared Function LoadElement_String(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As String = Nothing) As String

        Dim node As XmlNode = GetNode(parentnode, childnodename)
        If node IsNot Nothing Then
            ' An element that exists but is empty returns an empty string, not the default.
            Return node.InnerText
        Else
            Return defaultvalue
        End If

    End Function

    Friend Shared Function LoadElement_String(ByRef parentnode As XmlElement, childnodenames As String(), Optional defaultvalue As String = Nothing) As String

        If (childnodenames IsNot Nothing) Then
            ' The first name whose element exists wins, even if its text is empty; later names are
            ' not checked.
            For Each n In childnodenames
                Dim node As XmlNode = GetNode(parentnode, n)
                If node IsNot Nothing Then
                    Return node.InnerText
                End If
            Next
        End If
        Return defaultvalue

    End Function


    Friend Shared Function LoadElement_Boolean(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As Boolean = False) As Boolean

        Dim node As XmlNode = GetNode(parentnode, childnodename)
        If (node IsNot Nothing) Then
            Dim b As Boolean
            ' Boolean.TryParse takes "True" or "False" in any letter case, so text such as "1"
            ' falls back to the default.
            If Boolean.TryParse(node.InnerText, b) Then Return b
        End If
        Return defaultvalue

    End Function

    Friend Shared Function LoadElement_Boolean(ByRef parentnode As XmlElement, childnodenames As String(), Optional defaultvalue As Boolean = False) As Boolean

        If (childnodenames IsNot Nothing) Then
            For Each n In childnodenames
                Dim node As XmlNode = GetNode(parentnode, n)
                If (node IsNot Nothing) Then
                    Dim b As Boolean
                    ' Unlike the string overload, text that fails to parse moves on to the next
                    ' name.
                    If Boolean.TryParse(node.InnerText, b) Then Return b
                End If
            Next
        End If
        Return defaultvalue

    End Function

    ''' <summary>
    ''' The NaN default lets callers tell a missing or unreadable value from a stored zero.
    ''' </summary>
    Friend Shared Function LoadElement_Double(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As Double = Double.NaN) As Double

        Dim node As XmlNode = GetNode(parentnode, childnodename)
        If (node IsNot Nothing) Then
            Dim d As Double
            If Double.TryParse(node.InnerText, d) Then Return d
        End If
        Return defaultvalue

    End Function

    Friend Shared Function LoadElement_Double(ByRef parentnode As XmlElement, childnodenames As String(), Optional defaultvalue As Double = Double.NaN) As Double


        If (childnodenames IsNot Nothing) Then
            For Each n In childnodenames
                Dim node As XmlNode = GetNode(parentnode, n)
                If (node IsNot Nothing) Then
                    Dim d As Double
                    If Double.TryParse(node.InnerText, d) Then Return d
                End If
            Next
        End If
        Return defaultvalue

    End Function

    Public Shared Function LoadElement_Integer(ByRef parentnode As XmlElement, childnodename As String, Optional defaultvalue As Integer = 0) As Integer

        Dim node As XmlNode = GetNode(parentnode, childnodename)
        If (node IsNot Nothing) Then
            Dim i As Integer
            ' Text with a fraction, such as "3.5", or a number beyond Integer's range fails and
            ' gives the default.
            If Integer.TryParse(node.InnerText, i) Then Return i
        End If
        Return defaultvalue

    End Function

    Public Shared Function LoadElement_Date(ByRef parentnode As XmlElement, childnodename As String, Optional ByVal defaultvalue As Date = Nothing) As Date

        Dim node As XmlNode = GetNode(parentnode, childnodename)

        If node IsNot Nothing Then
            ' The ADS form needs at least seven parts, because fewer make parts(6) throw, which is
            ' caught and gives the default. A part that fails to parse stays 0, so an empty hour
            ' gives hour 0, while an empty month or day makes the Date constructor throw and also
            ' gives the default.
            If Not String.IsNullOrWhiteSpace(node.InnerText) AndAlso node.InnerText.Length >= 3 AndAlso node.InnerText.Substring(0, 3) = "ADS" Then
                Try
                    Dim parts As String() = node.InnerText.Split(","c)
                    Dim Year, Month, Day, Hour, Minute, Second As Integer
                    Integer.TryParse(parts(1), Year)
                    Integer.TryParse(parts(2), Month)
                    Integer.TryParse(parts(3), Day)
                    Integer.TryParse(parts(4), Hour)
                    Integer.TryParse(parts(5), Minute)
                    Integer.TryParse(parts(6), Second)
                    Return New Date(Year, Month, Day, Hour, Minute, Second)
                Catch ex As Exception
                    Return defaultvalue
                End Try
            Else
                Dim d As Date
                ' Any other text goes through Date.TryParse with the current culture, and on
                ' failure it falls through to the default.
                If Date.TryParse(node.InnerText, d) Then Return d
            End If
        End If
        Return defaultvalue

    End Function

    ''' <summary>
    ''' Handles formats like the single-name overload. A name whose text fails to parse does not
    ''' stop the search. The next name is tried.
    ''' </summary>
    Public Shared Function LoadElement_Date(ByRef parentnode As XmlElement, childnodenames As String(), Optional ByVal defaultvalue As Date = Nothing) As Date

        If (childnodenames IsNot Nothing) Then
            For Each n In childnodenames
                Dim node As XmlNode = GetNode(parentnode, n)

                If node IsNot Nothing Then
                    If Not String.IsNullOrWhiteSpace(node.InnerText) AndAlso node.InnerText.Length >= 3 AndAlso node.InnerText.Substring(0, 3) = "ADS" Then
                        Try
                            Dim parts As String() = node.InnerText.Split(","c)
                            Dim Year, Month, Day, Hour, Minute, Second As Integer
                            Integer.TryParse(parts(1), Year)
                            Integer.TryParse(parts(2), Month)
                            Integer.TryParse(parts(3), Day)
                            Integer.TryParse(parts(4), Hour)
                            Integer.TryParse(parts(5), Minute)
                            Integer.TryParse(parts(6), Second)
                            Return New Date(Year, Month, Day, Hour, Minute, Second)
                        Catch ex As Exception
                            Continue For
                        End Try
                    Else
                        Dim d As Date
                        If Date.TryParse(node.InnerText, d) Then Return d
                    End If
                End If
            Next
        End If
        Return defaultvalue

    End Function

End Class
