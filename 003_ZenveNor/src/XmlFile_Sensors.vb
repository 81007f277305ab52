' Keeps sensor definitions in one XML file, axsensors.xml, whose root element Sensors holds one
' child per sensor, named by kind: Depthmeter, GasAnalyzer, PositioningDevice or ThicknessGauge.
' LoadXmlDocument must run first. It reads the file or creates it, and until it succeeds every
' other method sees no document and returns False or an empty list. GetAllSensors rebuilds sensor
' objects from the entries through GetNodeItem. AddSensor, UpdateSensor and DeleteSensor edit the
' in-memory document and then rewrite the whole file through SaveXmlDocument, matching entries by
' the text of their ID child.
Imports System.Xml

Friend Class XmlFile_Sensors

    ''' <summary>
    ''' Used only by GetNodeItem to build the simulation classes; when it is Nothing, entries that
    ''' would become simulations are skipped.
    ''' </summary>
    Private UIdispatcher As System.Windows.Threading.Dispatcher

    Private Const NodeID As String = "ID"
    Private Const MainNode As String = "Sensors"
    ''' <summary>
    ''' These are absolute XPath expressions, so SelectNodes finds only direct children of the root
    ''' Sensors element. Each NodeName_ value below must match the last step of its path, or saved
    ''' entries would never be found again.
    ''' </summary>
    Private Const SubNodes_DM As String = "/Sensors/Depthmeter"
    Private Const SubNodes_GA As String = "/Sensors/GasAnalyzer"
    Private Const SubNodes_PD As String = "/Sensors/PositioningDevice"
    Private Const SubNodes_TG As String = "/Sensors/ThicknessGauge"
    Private Const NodeName_DM As String = "Depthmeter"
    Private Const NodeName_GA As String = "GasAnalyzer"
    Private Const NodeName_PD As String = "PositioningDevice"
    Private Const NodeName_TG As String = "ThicknessGauge"

    Private xmlDoc As XmlDocument

    Private folderpath As String
    Private fullpath As String

    ''' <summary>
    ''' Guards only the file streams in LoadXmlDocument and SaveXmlDocument; the edits to xmlDoc in
    ''' AddSensor, UpdateSensor and DeleteSensor happen outside it.
    ''' </summary>
    Private lockobject As New Object
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Friend Sub New(ByVal ui_dispatcher As System.Windows.Threading.Dispatcher, ByVal folderpath As String)

        Me.folderpath = folderpath
        ' No separator is inserted, so folderpath must end with one for the file to land inside
        ' that folder.
        fullpath = folderpath & "axsensors.xml"
        UIdispatcher = ui_dispatcher

    End Sub

    ''' <summary>
    ''' Sensors come back grouped in a fixed order: depthmeters, gas analyzers, positioning devices,
    ''' then thickness gauges, each group in document order. An entry that GetNodeItem cannot use is
    ''' left out.
    ''' </summary>
    Friend Function GetAllSensors() As List(Of ISensor)

        Dim list As New List(Of ISensor)
        If xmlDoc Is Nothing OrElse xmlDoc.DocumentElement Is Nothing Then Return list

        Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes(SubNodes_DM)
        If nodes IsNot Nothing AndAlso nodes.Count > 0 Then
            For i As Integer = 0 To nodes.Count - 1
                ' The element name chooses the group and the interface for the cast, while the
                ' Type child inside the entry chooses the class GetNodeItem builds.
                Dim s = CType(GetNodeItem(nodes(i)), IDepthmeter)
                If s IsNot Nothing Then list.Add(s)
            Next
        End If

        nodes = xmlDoc.DocumentElement.SelectNodes(SubNodes_GA)
        If nodes IsNot Nothing AndAlso nodes.Count > 0 Then
            For i As Integer = 0 To nodes.Count - 1
                Dim s = CType(GetNodeItem(nodes(i)), IGasAnalyzer)
                If s IsNot Nothing Then list.Add(s)
            Next
        End If

        nodes = xmlDoc.DocumentElement.SelectNodes(SubNodes_PD)
        If nodes IsNot Nothing AndAlso nodes.Count > 0 Then
            For i As Integer = 0 To nodes.Count - 1
                Dim s = CType(GetNodeItem(nodes(i)), IPositioningDevice)
                If s IsNot Nothing Then list.Add(s)
            Next
        End If

        nodes = xmlDoc.DocumentElement.SelectNodes(SubNodes_TG)
        If nodes IsNot Nothing AndAlso nodes.Count > 0 Then
            For i As Integer = 0 To nodes.Count - 1
                Dim s = CType(GetNodeItem(nodes(i)), IThicknessGauge)
                If s IsNot Nothing Then list.Add(s)
            Next
        End If

        Return list

    End Function

    ''' <summary>
    ''' Returns True when item was written or an entry with its ID already exists; with
    ''' updateifexists False, that entry is left unchanged. An item with a blank ID is always
    ''' treated as new and is given a fresh GUID string, written back to item.ID so the caller sees
    ''' it.
    ''' </summary>
    Friend Function AddSensor(item As ISensor, updateifexists As Boolean) As Boolean

        If item Is Nothing Then Return False
        Dim node As String = String.Empty
        ' Analox and SatSystems share the GasAnalyzer group. Undefined maps to no group, leaving
        ' node empty, so the method returns False without touching the file.
        If (item.Type = SensorTypes.Analox Or item.Type = SensorTypes.SatSystems) Then
            node = SubNodes_GA
        ElseIf item.Type = SensorTypes.Keller Then
            node = SubNodes_DM
        ElseIf item.Type = SensorTypes.NmeaPos Then
            node = SubNodes_PD
        ElseIf item.Type = SensorTypes.Cygnus Then
            node = SubNodes_TG
        End If
        If (Not String.IsNullOrWhiteSpace(node)) Then
            If xmlDoc IsNot Nothing AndAlso xmlDoc.DocumentElement IsNot Nothing Then
                If Not String.IsNullOrWhiteSpace(item.ID) Then
                    Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes(node)
                    If nodes IsNot Nothing Then
                        For Each currentnode As XmlNode In nodes
                            Dim sensorid As XmlNode = currentnode.SelectSingleNode(NodeID)
                            If sensorid IsNot Nothing Then
                                Dim id As String = sensorid.InnerText
                                If (item.ID = id) Then
                                    Dim parentnode As XmlNode = currentnode.ParentNode
                                    Dim newnode As XmlElement = CreateNode(xmlDoc, item)
                                    If (newnode IsNot Nothing) Then
                                        If (updateifexists) Then
                                            parentnode.ReplaceChild(newnode, currentnode)
                                            SaveXmlDocument()
                                        End If
                                        Return True
                                    End If
                                End If
                            End If
                        Next
                    End If
                Else
                    ' Example: a Keller item with ID "" gets a new GUID, a Depthmeter element is
                    ' appended under the root, the file is rewritten and True is returned.
                    item.ID = Guid.NewGuid().ToString()
                End If
                ' Also reached when a non-blank ID matched no entry, so that ID is stored as
                ' given.
                Dim sensornode As XmlElement = CreateNode(xmlDoc, item)
                If (sensornode IsNot Nothing) Then
                    xmlDoc.DocumentElement.AppendChild(sensornode)
                    SaveXmlDocument()
                    Return True
                End If
            End If
        End If
        Return False

    End Function


    ''' <summary>
    ''' Replaces the first entry whose ID equals item.ID and rewrites the file. Unlike AddSensor it
    ''' never appends: an unknown ID, an Undefined type or no loaded document gives False.
    ''' </summary>
    Friend Function UpdateSensor(item As ISensor) As Boolean

        If item Is Nothing Then Return False
        Dim node As String = String.Empty
        If (item.Type = SensorTypes.Analox Or item.Type = SensorTypes.SatSystems) Then
            node = SubNodes_GA
        ElseIf item.Type = SensorTypes.Keller Then
            node = SubNodes_DM
        ElseIf item.Type = SensorTypes.NmeaPos Then
            node = SubNodes_PD
        ElseIf item.Type = SensorTypes.Cygnus Then
            node = SubNodes_TG
        End If
        If (Not String.IsNullOrWhiteSpace(node)) Then
            If xmlDoc IsNot Nothing AndAlso xmlDoc.DocumentElement IsNot Nothing Then
                Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes(node)
                If nodes IsNot Nothing Then
                    For Each currentnode As XmlNode In nodes
                        Dim sensorid As XmlNode = currentnode.SelectSingleNode(NodeID)
                        If sensorid IsNot Nothing Then
                            Dim id As String = sensorid.InnerText
                            If (item.ID = id) Then
                                Dim parentnode As XmlNode = currentnode.ParentNode
                                Dim newnode As XmlElement = CreateNode(xmlDoc, item)
                                If (newnode IsNot Nothing) Then
                                    parentnode.ReplaceChild(newnode, currentnode)
                                    SaveXmlDocument()
                                    Return True
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return False

    End Function



    ''' <summary>
    ''' Removes only the first entry whose ID equals item.ID; other entries with the same ID stay.
    ''' Returns False when nothing matches.
    ''' </summary>
    Friend Function DeleteSensor(item As ISensor) As Boolean

        If item Is Nothing Then Return False
        Dim node As String = String.Empty
        If (item.Type = SensorTypes.Analox Or item.Type = SensorTypes.SatSystems) Then
            node = SubNodes_GA
        ElseIf item.Type = SensorTypes.Keller Then
            node = SubNodes_DM
        ElseIf item.Type = SensorTypes.NmeaPos Then
            node = SubNodes_PD
        ElseIf item.Type = SensorTypes.Cygnus Then
            node = SubNodes_TG
        End If
        If (Not String.IsNullOrWhiteSpace(node)) Then
            If xmlDoc IsNot Nothing AndAlso xmlDoc.DocumentElement IsNot Nothing Then
                Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes(node)
                If nodes IsNot Nothing Then
                    For Each currentnode As XmlNode In nodes
                        Dim sensorid As XmlNode = currentnode.SelectSingleNode(NodeID)
                        If sensorid IsNot Nothing Then
                            Dim id As String = sensorid.InnerText
                            If (item.ID = id) Then
                                Dim parentnode As XmlNode = currentnode.ParentNode
                                parentnode.RemoveChild(currentnode)
                                SaveXmlDocument()
                                Return True
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Element names here must agree with the group paths, so a written item is found again by the
    ''' other methods. Undefined gives Nothing, which callers treat as nothing to write.
    ''' </summary>
    Private Function CreateNode(xmlDoc As XmlDocument, item As ISensor) As XmlElement

        If (item.Type = SensorTypes.Analox Or item.Type = SensorTypes.SatSystems) Then
            Return item.CreateXmlNode(xmlDoc, NodeName_GA)
        ElseIf item.Type = SensorTypes.Keller Then
            Return item.CreateXmlNode(xmlDoc, NodeName_DM)
        ElseIf item.Type = SensorTypes.NmeaPos Then
            Return item.CreateXmlNode(xmlDoc, NodeName_PD)
        ElseIf item.Type = SensorTypes.Cygnus Then
            Return item.CreateXmlNode(xmlDoc, NodeName_TG)
        End If
        Return Nothing

    End Function


    ''' <summary>
    ''' Real sensors receive the node in their constructor, while simulations get the dispatcher
    ''' first and load the node afterwards. In every branch the object's XmlLoadingFailed flag
    ''' decides whether it is returned or Nothing.
    ''' </summary>
    Private Function GetNodeItem(ByVal node As XmlNode) As ISensor

        If node Is Nothing Then Return Nothing
        Dim xmltype As XmlNode = node.SelectSingleNode("Type")
        Dim sensortype As SensorTypes
        If xmltype IsNot Nothing Then
            ' Enum.TryParse accepts a name or a number. An entry with unknown text is left out.
            If Not [Enum].TryParse(xmltype.InnerText, sensortype) Then Return Nothing
        Else
            ' A missing Type child is handled like an explicit Undefined, leading to the
            ' simulation branch.
            sensortype = SensorTypes.Undefined
        End If


        ' Enum.TryParse also accepts numbers outside the enum, so a Type of "9" parses, matches
        ' none of these branches and ends in Nothing.
        If (sensortype = SensorTypes.Keller) Then
            Dim dm As New Depthmeter(node)
            If dm.XmlLoadingFailed Then Return Nothing Else Return dm
        ElseIf sensortype = SensorTypes.SatSystems Or sensortype = SensorTypes.Analox Then
            Dim ga As New GasAnalyzer(node)
            If ga.XmlLoadingFailed Then Return Nothing Else Return ga
        ElseIf sensortype = SensorTypes.NmeaPos Then
            Dim pd As New PositioningDevice(node)
            If pd.XmlLoadingFailed Then Return Nothing Else Return pd
        ElseIf sensortype = SensorTypes.Cygnus Then
            Dim tg As New ThicknessGauge(node)
            If tg.XmlLoadingFailed Then Return Nothing Else Return tg
        ElseIf sensortype = SensorTypes.Undefined Then
            ' Simulations are recognised only by exact Address text, so padded or reformatted
            ' numbers match nothing. One group of three addresses selects the gas analyzer
            ' simulation and another the depthmeter simulation. Any other address yields Nothing.
            Dim addressnode As XmlNode = node.SelectSingleNode("Address")
            Dim address As String = addressnode.InnerText
            If Me.UIdispatcher IsNot Nothing Then
                If address = "-884" Or address = "-885" Or address = "-886" Then
                    Dim gasim As New GasAnalyzerSimulation(Me.UIdispatcher)
                    gasim.LoadFromXmlNode(node)
                    If gasim.XmlLoadingFailed Then Return Nothing Else Return gasim
                ElseIf address = "-887" Or address = "-888" Or address = "-889" Then
                    Dim dmsim As New DepthmeterSimulation(Me.UIdispatcher)
                    dmsim.LoadFromXmlNode(node)
                    If dmsim.XmlLoadingFailed Then Return Nothing Else Return dmsim
                End If
            End If
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Loads the document, or creates a new one
    ''' </summary>
    Friend Sub LoadXmlDocument()

        ' A fresh document replaces any earlier one, so calling this again discards unsaved
        ' in-memory changes.
        xmlDoc = New XmlDocument
        If IO.File.Exists(fullpath) Then
            Try
                SyncLock lockobject
                    ' Open the stream and read it back.
                    Using fs As IO.FileStream = New IO.FileStream(fullpath, IO.FileMode.Open)
                        xmlDoc.Load(fs)
                        fs.Close()
                    End Using
                End SyncLock
                Return
            Catch ex As Exception
                ' A file that exists but cannot be read is left as it is. With no document, every
                ' public method returns False or an empty list.
                xmlDoc = Nothing
                Exit Sub
            End Try
        Else
            ' A missing file is created only when folderpath passes IsValidPath; otherwise the
            ' class runs with no document.
            If IsValidPath(Me.folderpath) Then
                My.Computer.FileSystem.CreateDirectory(folderpath)
            Else
                xmlDoc = Nothing
                Exit Sub
            End If
        End If

        ' The file doesn't exist yet
        ' Let's create it
        Try
            ' An empty root Sensors element is enough for every group path to return an empty
            ' list.
            Dim node As XmlElement = xmlDoc.CreateElement(MainNode)
            xmlDoc.AppendChild(node)
            SyncLock lockobject
                Using fs As IO.FileStream = New IO.FileStream(fullpath, IO.FileMode.Create)
                    xmlDoc.Save(fs)
                    fs.Close()
                End Using
            End SyncLock
        Catch ex As Exception
            xmlDoc = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' FileMode.Create truncates the file, so it ends up holding exactly the in-memory document.
    ''' Write errors are not caught and reach the caller after the in-memory change has already been
    ''' made.
    ''' </summary>
    Private Sub SaveXmlDocument()

        If xmlDoc IsNot Nothing Then
            SyncLock lockobject
                Using fs As IO.FileStream = New IO.FileStream(fullpath, IO.FileMode.Create)
                    xmlDoc.Save(fs)
                    fs.Close()
                End Using
            End SyncLock
        End If

    End Sub

    ''' <summary>
    ''' Accepts only rooted paths already in the form Path.GetFullPath returns. A relative folder
    ''' such as "data\" fails the rooted test, and a rooted path containing "..\" fails because
    ''' GetFullPath removes that segment and the strings differ.
    ''' </summary>
    Private Function IsValidPath(path As String) As Boolean

        If String.IsNullOrWhiteSpace(path) Then Return False
        If Not IO.Path.IsPathRooted(path) Then Return False
        ' The path must already be in its full, resolved form
        If IO.Path.GetFullPath(path) <> path Then Return False
        Return True

    End Function

End Class
