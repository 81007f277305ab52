''' <summary>
''' Keeps a camera list and one system-settings block in an XML document that mirrors a file named
''' axcameras.xml inside a given folder. LoadXmlDocument must run first. It reads the file, or
''' creates the folder and a file holding an empty Cameras root. Until it succeeds, every lookup
''' returns Nothing and every change returns False. Cameras are matched on the text of their
''' SerialNumber child element, and each add, replace, delete or system rewrite saves the whole
''' document straight back to disk under one shared lock.
''' </summary>
Friend Class XmlFile_Cameras

    Private Const MainNode As String = "Cameras"
    ''' <summary>
    ''' Because these XPath paths start with "/", SelectNodes evaluates them from the document root,
    ''' so they match only when the root element is named Cameras.
    ''' </summary>
    Private Const SubNodes As String = "/Cameras/Camera"
    Private Const NodeName As String = "Camera"
    Private Const SystemSubNodes As String = "/Cameras/System"
    Private Const SystemNodeName As String = "System"

    Private xmlDoc As Xml.XmlDocument
    Private ReadOnly folderpath As String
    Private ReadOnly fullpath As String
    Private ReadOnly lockobject As New Object

    Friend Sub New(folderpath As String)
        Me.folderpath = folderpath
        ' The file name is appended with no separator, so folderpath must already end with one:
        ' "C:\Data\" gives "C:\Data\axcameras.xml".
        Me.fullpath = folderpath & "axcameras.xml"
    End Sub

    ' XML

    Friend Function GetCamNodes() As Xml.XmlNodeList

        If Me.xmlDoc Is Nothing OrElse Me.xmlDoc.DocumentElement Is Nothing Then Return Nothing

        Dim nodes As Xml.XmlNodeList = Me.xmlDoc.DocumentElement.SelectNodes(SubNodes)
        ' An empty result is turned into Nothing rather than an empty list, so callers need to
        ' test only for Nothing.
        If nodes IsNot Nothing AndAlso nodes.Count > 0 Then
            Return nodes
        Else
            Return Nothing
        End If

    End Function

    Friend Function GetCamNode(serial As String) As Xml.XmlNode

        If String.IsNullOrWhiteSpace(serial) Then Return Nothing
        If Me.xmlDoc Is Nothing OrElse Me.xmlDoc.DocumentElement Is Nothing Then Return Nothing

        Dim nodes As Xml.XmlNodeList = Me.xmlDoc.DocumentElement.SelectNodes(SubNodes)
        If nodes IsNot Nothing AndAlso nodes.Count > 0 Then
            For Each node As Xml.XmlNode In nodes
                Dim serial_xml As String = XmlUtilities.LoadElement_String(node, "SerialNumber")
                ' The first camera in document order with a matching serial wins, and later
                ' duplicates are never reached.
                If serial = serial_xml Then Return node
            Next
            Return Nothing
        Else
            Return Nothing
        End If

    End Function

    Friend Function AddCamera(cam As Camera, updateifexists As Boolean) As Boolean

        If cam Is Nothing Then Return False
        If Me.xmlDoc IsNot Nothing AndAlso Me.xmlDoc.DocumentElement IsNot Nothing Then

            ' A blank serial skips the search, so such a camera is always appended, even if an
            ' identical one is already stored.
            If Not String.IsNullOrWhiteSpace(cam.SerialNumber) Then
                Dim nodes As Xml.XmlNodeList = Me.xmlDoc.DocumentElement.SelectNodes(SubNodes)
                If nodes IsNot Nothing AndAlso nodes.Count > 0 Then
                    For Each node As Xml.XmlNode In nodes
                        Dim serial As String = XmlUtilities.LoadElement_String(node, "SerialNumber")
                        If cam.SerialNumber = serial Then

                            Dim parentnode As Xml.XmlNode = node.ParentNode
                            Dim childnode As Xml.XmlElement = cam.CreateXmlNode(Me.xmlDoc, NodeName)
                            If childnode IsNot Nothing Then
                                ' When the serial already exists, the call reports True even if
                                ' updateifexists is False and nothing changed, so True means
                                ' present, not written.
                                If updateifexists Then
                                    ' ReplaceChild puts the new element at the old one's position,
                                    ' keeping list order, and the method returns right after,
                                    ' leaving the loop before it sees the altered tree.
                                    parentnode.ReplaceChild(childnode, node)
                                    SaveXmlDocument()
                                End If
                                Return True
                            End If
                        End If
                    Next
                End If
            End If

            ' This is reached when no stored serial matches or the serial is blank, and new
            ' cameras go to the end of the root.
            Dim newnode As Xml.XmlElement = cam.CreateXmlNode(Me.xmlDoc, NodeName)
            If newnode IsNot Nothing Then
                Me.xmlDoc.DocumentElement.AppendChild(newnode)
                SaveXmlDocument()
                Return True                                     ' successfully appended
            End If

        End If

        Return False

    End Function

    Friend Function DeleteCamera(cam As Camera) As Boolean

        If cam Is Nothing Then Return False
        If Me.xmlDoc IsNot Nothing AndAlso Me.xmlDoc.DocumentElement IsNot Nothing Then

            If Not String.IsNullOrWhiteSpace(cam.SerialNumber) Then
                Dim nodes As Xml.XmlNodeList = Me.xmlDoc.DocumentElement.SelectNodes(SubNodes)
                If nodes IsNot Nothing AndAlso nodes.Count > 0 Then
                    For Each node As Xml.XmlNode In nodes
                        Dim serial As String = XmlUtilities.LoadElement_String(node, "SerialNumber")
                        If cam.SerialNumber = serial Then
                            ' Only the first matching node is removed, so a duplicate serial needs
                            ' another call.
                            node.ParentNode.RemoveChild(node)
                            SaveXmlDocument()
                            Return True
                        End If
                    Next
                End If
            End If

        End If

        Return False

    End Function

    Friend Function GetSystemNode() As Xml.XmlNode

        If Me.xmlDoc Is Nothing OrElse Me.xmlDoc.DocumentElement Is Nothing Then Return Nothing

        Dim nodes As Xml.XmlNodeList = Me.xmlDoc.DocumentElement.SelectNodes(SystemSubNodes)
        If nodes IsNot Nothing AndAlso nodes.Count > 0 Then
            ' When several System elements exist, only the first is returned.
            Return nodes(0)
        Else
            Return Nothing
        End If

    End Function

    Friend Function UpdateSystemNode() As Boolean

        If Me.xmlDoc IsNot Nothing AndAlso Me.xmlDoc.DocumentElement IsNot Nothing Then
            Dim nodes As Xml.XmlNodeList = Me.xmlDoc.DocumentElement.SelectNodes(SystemSubNodes)
            If nodes IsNot Nothing AndAlso nodes.Count > 0 Then

                Dim parentNode As Xml.XmlNode = nodes(0).ParentNode
                ' The System element is rebuilt from the current VideoModule renderer and decoder
                ' values rather than edited, so any other children it held are dropped.
                Dim node As Xml.XmlElement = Me.xmlDoc.CreateElement(SystemNodeName)
                XmlUtilities.AppendChild(Me.xmlDoc, node, VideoModule.VM_Renderer, "VM_Renderer")
                XmlUtilities.AppendChild(Me.xmlDoc, node, VideoModule.VM_Decoder, "VM_Decoder")
                parentNode.ReplaceChild(node, nodes(0))
                SaveXmlDocument()
                Return True

            Else

                ' With no System element yet, the same content is appended to the root, so the
                ' method succeeds whenever a document is loaded.
                Dim node As Xml.XmlElement = Me.xmlDoc.CreateElement(SystemNodeName)
                XmlUtilities.AppendChild(Me.xmlDoc, node, VideoModule.VM_Renderer, "VM_Renderer")
                XmlUtilities.AppendChild(Me.xmlDoc, node, VideoModule.VM_Decoder, "VM_Decoder")
                Me.xmlDoc.DocumentElement.AppendChild(node)
                SaveXmlDocument()
                Return True

            End If
        End If

        Return False

    End Function

    ' Document Loading

    Friend Sub LoadXmlDocument()

        ' A fresh document is made on every call, replacing whatever was held before.
        Me.xmlDoc = New Xml.XmlDocument

        If System.IO.File.Exists(Me.fullpath) Then
            Try
                SyncLock (Me.lockobject)
                    Using stream As New IO.FileStream(Me.fullpath, IO.FileMode.Open)
                        Me.xmlDoc.Load(stream)
                        stream.Close()
                    End Using
                End SyncLock
                ' Leaving here keeps a file that loaded from being overwritten by the empty-root
                ' step below.
                Exit Sub
            Catch ex As Exception
                ' A file that fails to load is kept as it is and no document is loaded.
                Me.xmlDoc = Nothing : Exit Sub
            End Try
        Else
            ' With no file, the folder is created first so the save below can open the path, and
            ' an invalid folder path leaves no document.
            If Utilities.IsValidPath(Me.folderpath) Then My.Computer.FileSystem.CreateDirectory(Me.folderpath) Else Me.xmlDoc = Nothing : Exit Sub
        End If

        Try
            Dim rootnode As Xml.XmlElement = Me.xmlDoc.CreateElement(MainNode)
            Me.xmlDoc.AppendChild(rootnode)
            SyncLock (Me.lockobject)
                ' FileMode.Create makes the file or truncates it, so a new file holds just an
                ' empty Cameras root.
                Using stream As New IO.FileStream(Me.fullpath, IO.FileMode.Create)
                    Me.xmlDoc.Save(stream)
                    stream.Close()
                End Using
            End SyncLock
        Catch ex As Exception
            Me.xmlDoc = Nothing : Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Writes the whole in-memory document over the file, and each change method calls this at
    ''' once, so the disk matches memory after every edit.
    ''' </summary>
    Private Sub SaveXmlDocument()

        If Me.xmlDoc Is Nothing Then Exit Sub

        ' The lock serializes this write with the reads and writes in LoadXmlDocument, and it
        ' covers only the file stream, not the in-memory document.
        SyncLock (Me.lockobject)
            Using stream As New IO.FileStream(Me.fullpath, IO.FileMode.Create)
                Me.xmlDoc.Save(stream)
                stream.Close()
            End Using
        End SyncLock

    End Sub

End Class
