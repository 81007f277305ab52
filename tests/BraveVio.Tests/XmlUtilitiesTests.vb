Imports System.Xml
Imports BraveVio
Imports Xunit

Public Class XmlUtilitiesTests
    ''' <summary>
    ''' Returns the root and hands back its new document through ByRef, so the tests create children
    ''' with the document that owns the root, as XmlDocument requires.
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
        Dim notext As String = Nothing
        XmlUtilities.AppendChild(doc, root, 12.75, "depth")
        XmlUtilities.AppendChild(doc, root, True, "flag")
        XmlUtilities.AppendChild(doc, root, "abc", "name")
        XmlUtilities.AppendChild(doc, root, started, "start")
        XmlUtilities.AppendChild(doc, root, CByte(200), "level")
        XmlUtilities.AppendChild(doc, root, VideoRenderer.EVR, "renderer")
        ' A Nothing string is written as an element that exists but is empty, so it reads back as
        ' "" and the default "d" is not used.
        XmlUtilities.AppendChild(doc, root, notext, "empty")
        Dim reread As New XmlDocument()
        ' Reparsing the serialized text makes each value below come back from its written form,
        ' not from the in-memory nodes.
        reread.LoadXml(doc.OuterXml)
        Dim back As XmlElement = reread.DocumentElement
        Assert.Equal(12.75, XmlUtilities.LoadElement_Double(back, "depth"))
        Assert.True(XmlUtilities.LoadElement_Boolean(back, "flag"))
        Assert.Equal("abc", XmlUtilities.LoadElement_String(back, "name"))
        Assert.Equal(started, XmlUtilities.LoadElement_Date(back, "start"))
        Assert.Equal(CByte(200), XmlUtilities.LoadElement_Byte(back, "level"))
        Assert.Equal("EVR", XmlUtilities.LoadElement_String(back, "renderer"))
        Assert.Equal("", XmlUtilities.LoadElement_String(back, "empty", "d"))
        ' Dates are written as ADS followed by year, month, day, hour, minute and second,
        ' comma-separated, with no zero padding.
        Assert.Equal("ADS,2024,3,5,14,7,9", back.SelectSingleNode("start").InnerText)
    End Sub

    <Fact>
    Public Sub FallbackNamesAreTriedInOrder()
        Dim doc As XmlDocument = Nothing
        Dim root As XmlElement = NewRoot(doc)
        XmlUtilities.AppendChild(doc, root, "x", "bad")
        XmlUtilities.AppendChild(doc, root, 3.5, "oldname")
        XmlUtilities.AppendChild(doc, root, New Date(2020, 1, 2), "olddate")
        XmlUtilities.AppendChild(doc, root, "ADS,2020,13", "brokendate")
        ' Names are tried in order: newname is missing and bad holds text that is not a number, so
        ' 3.5 comes from oldname; the string loader stops at bad, since any text is a string.
        Assert.Equal(3.5, XmlUtilities.LoadElement_Double(root, {"newname", "bad", "oldname"}))
        Assert.Equal("x", XmlUtilities.LoadElement_String(root, {"missing", "bad", "oldname"}))
        Assert.Equal(New Date(2020, 1, 2), XmlUtilities.LoadElement_Date(root, {"bad", "olddate"}))
        ' ADS,2020,13 cannot be read as a date, so it is skipped and olddate is used.
        Assert.Equal(New Date(2020, 1, 2), XmlUtilities.LoadElement_Date(root, {"brokendate", "olddate"}))
        Assert.Equal(9, XmlUtilities.LoadElement_Integer(root, {"a", "b"}, 9))
    End Sub

    <Fact>
    Public Sub MissingOrUnreadableElementsGiveTheDefault()
        Dim doc As XmlDocument = Nothing
        Dim root As XmlElement = NewRoot(doc)
        XmlUtilities.AppendChild(doc, root, "not a number", "depth")
        XmlUtilities.AppendChild(doc, root, 300, "level")
        XmlUtilities.AppendChild(doc, root, "xy", "short")
        XmlUtilities.AppendChild(doc, root, "ADS,2024,0,1,0,0,0", "month0")
        Dim fallbackdate As New Date(2000, 1, 1)
        ' Without a default, unparsable text gives NaN; 300 is outside Byte's 0 to 255 range, so
        ' the given 7 is returned.
        Assert.True(Double.IsNaN(XmlUtilities.LoadElement_Double(root, "depth")))
        Assert.Equal(CByte(7), XmlUtilities.LoadElement_Byte(root, "level", 7))
        Assert.Equal(fallbackdate, XmlUtilities.LoadElement_Date(root, "short", fallbackdate))
        Assert.Equal(fallbackdate, XmlUtilities.LoadElement_Date(root, {"short"}, fallbackdate))
        ' Month 0 makes no valid date, so the fallback is returned, as for the too-short "xy".
        Assert.Equal(fallbackdate, XmlUtilities.LoadElement_Date(root, "month0", fallbackdate))
        Assert.Equal(5, XmlUtilities.LoadElement_Integer(root, " ", 5))
        ' A Nothing parent gives False rather than an exception.
        Assert.False(XmlUtilities.LoadElement_Boolean(Nothing, "flag"))
    End Sub
End Class
