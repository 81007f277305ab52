Imports System.Xml

' 004: write the video renderer choice as an XML child and read it back, with a default for a missing one.
Module VideoExample
    Public Sub Run()
        Dim doc As New XmlDocument()
        Dim system As XmlElement = doc.CreateElement("System")
        doc.AppendChild(system)
        BraveVio.XmlUtilities.AppendChild(doc, system, BraveVio.VideoRenderer.EVR, "VM_Renderer")
        Console.WriteLine("004 xml: " & doc.OuterXml)
        Console.WriteLine("004 read: renderer=" & BraveVio.XmlUtilities.LoadElement_String(system, "VM_Renderer") &
                          " decoder=" & BraveVio.XmlUtilities.LoadElement_String(system, "VM_Decoder", BraveVio.VideoDecoder.Default.ToString()))
    End Sub
End Module
