Imports System.IO
Imports System.Xml
Imports Xunit
Imports ZenveNor

Public Class SaveFileTests
    <Fact>
    Public Sub UnreadableFileIsKept()
        ' Paths are built by concatenation, so the unique temp folder name ends with a separator.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ZenveNor.Tests." & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(folder)
        Try
            ' The Depthmeter element is never closed, so the XML is malformed.
            Dim text As String = "<Sensors><Depthmeter><ID>a</ID></Sensors>"
            File.WriteAllText(folder & "axsensors.xml", text)
            Dim save As New XmlFile_Sensors(Nothing, folder)
            save.LoadXmlDocument()
            Assert.Empty(save.GetAllSensors())
            ' Loading the bad file leaves it exactly as written.
            Assert.Equal(text, File.ReadAllText(folder & "axsensors.xml"))
        Finally
            ' The folder is deleted recursively even if an assert fails.
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ShortOrBadDateGivesDefaultOrNextName()
        Dim doc As New XmlDocument()
        ' Short has a single field, Bad has month 0, and Good is well formed.
        doc.LoadXml("<S><Short>AD</Short><Bad>ADS,2026,0,1,0,0,0</Bad><Good>ADS,2026,12,16,9,30,0</Good></S>")
        Dim parent As XmlElement = doc.DocumentElement
        Dim fallback As New Date(2000, 1, 1)
        ' Too few fields gives the fallback.
        Assert.Equal(fallback, XmlUtilities.LoadElement_Date(parent, "Short", fallback))
        ' The names are tried in order: Short and Bad fail, so Good supplies the result.
        Assert.Equal(New Date(2026, 12, 16, 9, 30, 0), XmlUtilities.LoadElement_Date(parent, {"Short", "Bad", "Good"}, fallback))
    End Sub
End Class
