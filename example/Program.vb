Imports System.Xml

Module Program
    ''' <summary>
    ''' Each example runs in turn and writes lines tagged with its own number, so the console output
    ''' follows this order.
    ''' </summary>
    Sub Main()
        XmlExample()
        ChartsExample.Run()
        SensorsExample.Run()
        VideoExample.Run()
        LicenceExample.Run()
        PlanningExample.Run()
    End Sub

    ' 008: write typed values as XML children and read them back.
    Sub XmlExample()
        Dim doc As New XmlDocument()
        Dim root As XmlElement = doc.CreateElement("plan")
        doc.AppendChild(root)
        ' The one AppendChild name takes both the Double here and the Date below; each is read
        ' back by the loader that matches its type.
        SelbeTra.XmlUtilities.AppendChild(doc, root, 18.5, "depth")
        SelbeTra.XmlUtilities.AppendChild(doc, root, New Date(2026, 12, 16, 9, 30, 0), "start")
        Console.WriteLine("008 xml: " & doc.OuterXml)
        Console.WriteLine("008 read: depth=" & SelbeTra.XmlUtilities.LoadElement_Double(root, "depth") &
                          " start=" & SelbeTra.XmlUtilities.LoadElement_Date(root, "start").ToString("yyyy-MM-dd HH:mm"))
    End Sub
End Module
