Imports System.Xml
Imports SelbeTra

''' <summary>
''' Custom-mode editor: a single-level schedule on air, chosen directly by its table depth and
''' bottom time (no EAD, no multilevel, no modifiers). DecoSchedule is never Nothing; when no row
''' matches, it holds NaN values and no steps. ScheduleComputed is raised after every computation.
''' </summary>
Public Class CustomScheduleEditor
    Inherits ObservableObject
    Implements IXmlObject

    Friend ReadOnly Property profile As DiveProfile

    Public Event ScheduleComputed As EventHandler

    Public ReadOnly Property DecoSchedule As New DecoSchedule

#Region "Inputs"
    ''' <summary>
    ''' Depth looked up in the table, in the family unit. The schedule is the first row at or
    ''' below it.
    ''' </summary>
    Public Property Depth As Double
        Get
            Return _depth
        End Get
        Set(value As Double)
            If Not (_depth = value OrElse (Double.IsNaN(_depth) AndAlso Double.IsNaN(value))) Then
                _depth = value
                UpdateOutputSchedule_FromDepth()
                NotifyPropertyChanged("Depth")
            End If
        End Set
    End Property
    Private _depth As Double = Double.NaN

    ''' <summary>
    ''' Bottom time looked up in the table, in minutes from leaving the surface.
    ''' </summary>
    Public Property BottomTime As Double
        Get
            Return _bottomtime
        End Get
        Set(value As Double)
            If Not (_bottomtime = value OrElse (Double.IsNaN(_bottomtime) AndAlso Double.IsNaN(value))) Then
                _bottomtime = value
                UpdateOutputSchedule_FromDepth()
                NotifyPropertyChanged("BottomTime")
            End If
        End Set
    End Property
    Private _bottomtime As Double = Double.NaN
#End Region

    ''' <summary>
    ''' Created before the profile's table manager exists, so it computes nothing.
    ''' </summary>
    Friend Sub New(profile As DiveProfile)
        _profile = profile
    End Sub

    ''' <summary>
    ''' Copies the inputs only; Nothing keeps them. The caller recomputes afterwards.
    ''' </summary>
    Friend Sub ApplyNewInputs(preset As CustomScheduleEditor)
        If preset Is Nothing Then Exit Sub
        _depth = preset.Depth
        _bottomtime = preset.BottomTime
        NotifyPropertyChanged("Depth")
        NotifyPropertyChanged("BottomTime")
    End Sub

    ''' <summary>
    ''' Refills DecoSchedule from the table row of Depth and BottomTime.
    ''' </summary>
    Friend Sub UpdateOutputSchedule_FromDepth()
        Dim tm As DecoTableManager = profile.DecoTableManager
        Dim data As DecoTableData = Nothing
        If tm IsNot Nothing Then data = tm.DivingTableData

        If data Is Nothing OrElse Double.IsNaN(Depth) OrElse Depth <= 0 Then
            DecoSchedule.ResetDecoSchedule(True)
        Else
            Dim tabledepth As String = ""
            Dim tabledepthval As Double = Double.NaN
            Dim outofrange As Boolean = False
            Dim lowerbound As Double = Double.NaN
            data.GetScheduleDepth(Depth, 0, tabledepth, tabledepthval, outofrange, lowerbound)
            If outofrange Then
                DecoSchedule.ResetDecoSchedule(True)
            Else
                DecoSchedule.TableDepth = tabledepth
                DecoSchedule.TableDepthVal = tabledepthval
                Dim tablebt As String = ""
                Dim tablebtval As Double = Double.NaN
                If Not Double.IsNaN(BottomTime) AndAlso BottomTime > 0 Then
                    data.GetScheduleBottomTime(tabledepth, BottomTime, 0, tablebt, tablebtval, outofrange, lowerbound)
                Else
                    outofrange = True
                End If
                If outofrange Then
                    DecoSchedule.ResetDecoSchedule(False)
                Else
                    DecoSchedule.NoDLimit1 = data.GetNoDLimit(tabledepth, 0)
                    DecoSchedule.NoDLimit2 = Double.NaN
                    data.FillSchedule(tabledepth, tablebt, DecoSchedule)
                    DecoSchedule.NotifyDecoStepsChange()
                End If
            End If
        End If

        RaiseEvent ScheduleComputed(Me, EventArgs.Empty)
    End Sub

#Region "IXmlObject"
    Friend ReadOnly Property XmlLoadingFailed As Boolean Implements IXmlObject.XmlLoadingFailed

    Friend Function CreateXmlNode(xmlDoc As XmlDocument, nodename As String) As XmlElement Implements IXmlObject.CreateXmlNode
        Dim node As XmlElement = xmlDoc.CreateElement(nodename)
        XmlUtilities.AppendChild(xmlDoc, node, Depth, "Depth")
        XmlUtilities.AppendChild(xmlDoc, node, BottomTime, "BottomTime")
        Return node
    End Function

    ''' <summary>
    ''' Sets the inputs only; the owner recomputes after loading.
    ''' </summary>
    Friend Sub LoadFromXmlNode(node As XmlNode) Implements IXmlObject.LoadFromXmlNode
        _XmlLoadingFailed = False
        If node Is Nothing Then
            _XmlLoadingFailed = True
            Exit Sub
        End If
        _depth = XmlUtilities.LoadElement_Double(node, "Depth", Double.NaN)
        _bottomtime = XmlUtilities.LoadElement_Double(node, "BottomTime", Double.NaN)
    End Sub
#End Region

End Class
