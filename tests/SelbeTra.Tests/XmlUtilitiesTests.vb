Imports System.Xml
Imports SelbeTra
Imports Xunit

Public Class XmlUtilitiesTests
    ''' <summary>
    ''' Creates a new document with one root element and returns the root. The document comes back
    ''' through ByRef so the tests can add nodes to it.
    ''' </summary>
    Private Shared Function NewRoot(ByRef doc As XmlDocument) As XmlElement
        doc = New XmlDocument()
        Dim root As XmlElement = doc.CreateElement("root")
        doc.AppendChild(root)
        Return root
    End Function

    <Fact>
    Public Sub TypedValuesRoundTrip()
        Dim doc As XmlDocument = Nothing
        Dim root As XmlElement = NewRoot(doc)
        Dim started As New Date(2024, 3, 5, 14, 7, 9)
        XmlUtilities.AppendChild(doc, root, 12.75, "depth")
        XmlUtilities.AppendChild(doc, root, True, "flag")
        XmlUtilities.AppendChild(doc, root, "abc", "name")
        XmlUtilities.AppendChild(doc, root, started, "start")
        XmlUtilities.AppendChild(doc, root, 42, "count")
        ' Reloading from OuterXml checks that the values survive as text, not only as nodes in
        ' memory.
        Dim reread As New XmlDocument()
        reread.LoadXml(doc.OuterXml)
        Dim back As XmlElement = reread.DocumentElement
        Assert.Equal(12.75, XmlUtilities.LoadElement_Double(back, "depth"))
        Assert.True(XmlUtilities.LoadElement_Boolean(back, "flag"))
        Assert.Equal("abc", XmlUtilities.LoadElement_String(back, "name"))
        Assert.Equal(started, XmlUtilities.LoadElement_Date(back, "start"))
        Assert.Equal(42, XmlUtilities.LoadElement_Integer(back, "count"))
        ' Dates are written in a form of their own, beginning with "ADS,", and are read back
        ' exactly, seconds included.
        Assert.StartsWith("ADS,", back.SelectSingleNode("start").InnerText)
    End Sub

    <Fact>
    Public Sub FallbackNamesAreTriedInOrder()
        Dim doc As XmlDocument = Nothing
        Dim root As XmlElement = NewRoot(doc)
        XmlUtilities.AppendChild(doc, root, 3.5, "oldname")
        XmlUtilities.AppendChild(doc, root, "x", "label")
        ' With a list of names, the first one present is used: newname is absent, so oldname's 3.5
        ' is read.
        Assert.Equal(3.5, XmlUtilities.LoadElement_Double(root, {"newname", "oldname"}))
        Assert.Equal("x", XmlUtilities.LoadElement_String(root, {"missing", "label"}))
        ' When none of the names exists, the default passed in, True, is returned.
        Assert.True(XmlUtilities.LoadElement_Boolean(root, {"a", "b"}, True))
    End Sub

    <Fact>
    Public Sub MissingOrUnreadableElementsGiveTheDefault()
        Dim doc As XmlDocument = Nothing
        Dim root As XmlElement = NewRoot(doc)
        XmlUtilities.AppendChild(doc, root, "not a number", "depth")
        XmlUtilities.AppendChild(doc, root, "xy", "start")
        Dim fallbackdate As New Date(2000, 1, 1)
        ' Text that does not parse gives NaN for a Double even with no default passed. A missing
        ' Integer and an unreadable Date give the defaults passed in.
        Assert.True(Double.IsNaN(XmlUtilities.LoadElement_Double(root, "depth")))
        Assert.Equal(7, XmlUtilities.LoadElement_Integer(root, "count", 7))
        Assert.Equal(fallbackdate, XmlUtilities.LoadElement_Date(root, "start", fallbackdate))
        Assert.Equal("d", XmlUtilities.LoadElement_String(root, "nothing", "d"))
        ' A parent of Nothing gives False rather than throwing.
        Assert.False(XmlUtilities.LoadElement_Boolean(Nothing, "flag"))
    End Sub
End Class
