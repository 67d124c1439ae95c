' Stand-in for the CabineTRACK core service (CWS) and its NorthernApex client, a server that
' can't be had here. The service address names a folder: records.txt there answers look-ups, one
' record a line (tag key,item number,belt description,process code), and the client's thread
' appends each observation it sends to observations.txt there. No folder: not connected.
Imports System.Collections.Concurrent
Imports NorthernApex.RFID.EPCglobal.TDS

Namespace NorthernApex.CabineTRACK.CWS.Comm

    Public Class CWSRFIDRecord
        Public Property TagKey As String
        Public Property ItemNumber As String
        Public Property BeltDesc As String
        Public Property ProcessCode As Integer

        Public Overrides Function ToString() As String
            Return ItemNumber & " " & BeltDesc
        End Function
    End Class

    Public Class TagObservation
        Public Enum ObservationType
            Encoded
            Recoded
            Feedback
        End Enum

        Public Property Timestamp As Date
        Public Property ObsType As ObservationType
        Public Property ReaderId As Integer
        Public Property Antenna As Integer
        Public Property StationName As String
        Public Property Tag As EPCEncoding

        Public Sub SetTag(tag As EPCEncoding)
            Me.Tag = tag
        End Sub
    End Class

    Public NotInheritable Class CoreClientControlFactory
        Public Shared Function GetInstance(serviceAddress As String, stationId As String, timeout As Integer) As CoreClientControl
            Return New CoreClientControl(serviceAddress, stationId, timeout)
        End Function
    End Class

    Public NotInheritable Class CWSRFIDHelper
        Public Shared Function ReadByItemNumber(client As CoreClientControl, itemNumber As String, ByRef record As CWSRFIDRecord) As Boolean
            record = client.FindRecord(Function(r) r.ItemNumber = itemNumber)
            Return record IsNot Nothing
        End Function
    End Class

    Public Class CoreClientControl
        Inherits NorthernApex.Threading.ThreadManager

        Public Delegate Sub ConnectionStatusChangedDelegate(sender As Object, connectionestablished As Boolean)
        Public Delegate Sub TagObservationSentDelegate(sender As Object, tagID As Integer)
        Public Delegate Sub TagObservationStoredDelegate(sender As Object, tagID As Integer)

        Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate
        Public Event TagObservationSent As TagObservationSentDelegate
        Public Event TagObservationStored As TagObservationStoredDelegate

        Private ReadOnly _queue As New ConcurrentQueue(Of Tuple(Of Integer, TagObservation))
        Private _sent As Integer
        Private _connected As Boolean

        Public ReadOnly Property ServiceAddress As String
        Public ReadOnly Property StationId As String
        Public ReadOnly Property Timeout As Integer
        Public Property Options As Boolean()
        Public Property Username As String
        Public Property Password As String
        Public Property Settings As Object
        Public Property ControlsEnabled As Boolean

        Public Sub New(serviceAddress As String, stationId As String, timeout As Integer)
            _ServiceAddress = serviceAddress
            _StationId = stationId
            _Timeout = timeout
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return Directory.Exists(ServiceAddress)
            End Get
        End Property

        Public ReadOnly Property PendingCount As Integer
            Get
                Return _queue.Count
            End Get
        End Property

        Public Sub SetOptions(ParamArray options() As Boolean)
            Me.Options = options
        End Sub

        Public Sub SetCredentials(username As String, password As String)
            Me.Username = username
            Me.Password = password
        End Sub

        Public Sub Configure(sendObservations As Boolean, storeObservations As Boolean, settings As Object)
            Me.Settings = settings
        End Sub

        Public Sub SetControlState(enabled As Boolean, remote As Boolean, stationName As String)
            ControlsEnabled = enabled
        End Sub

        Public Function LookupRFIDRecord(tagKey As String, ByRef record As CWSRFIDRecord, useCache As Boolean, since As Date) As Boolean
            record = FindRecord(Function(r) r.TagKey = tagKey)
            Return record IsNot Nothing
        End Function

        Friend Function FindRecord(match As Func(Of CWSRFIDRecord, Boolean)) As CWSRFIDRecord
            Dim file = Path.Combine(ServiceAddress, "records.txt")
            If Not System.IO.File.Exists(file) Then Return Nothing
            Return System.IO.File.ReadAllLines(file).Select(Function(l) l.Split(","c)).Where(Function(f) f.Length = 4).
                Select(Function(f) New CWSRFIDRecord With {.TagKey = f(0).Trim(), .ItemNumber = f(1).Trim(), .BeltDesc = f(2).Trim(), .ProcessCode = CInt(f(3))}).
                FirstOrDefault(match)
        End Function

        ''' <summary>Queues the observation; the client's thread sends it.</summary>
        Public Sub SendTagObservation(observation As TagObservation)
            _queue.Enqueue(Tuple.Create(System.Threading.Interlocked.Increment(_sent), observation))
        End Sub

        Protected Overrides Sub Cycle()
            ' A client whose connection changed resumes sending on its next cycle.
            Dim connected = IsConnected
            If connected <> _connected Then
                _connected = connected
                RaiseEvent ConnectionStatusChanged(Me, _connected)
                Return
            End If
            Dim item As Tuple(Of Integer, TagObservation) = Nothing
            Do While _connected AndAlso _queue.TryPeek(item)
                Dim o = item.Item2
                System.IO.File.AppendAllText(Path.Combine(ServiceAddress, "observations.txt"),
                    String.Join(",", o.Timestamp.ToString("s"), o.ObsType, o.Tag, o.StationName, o.ReaderId, o.Antenna) & Environment.NewLine)
                _queue.TryDequeue(item)
                RaiseEvent TagObservationSent(Me, item.Item1)
                RaiseEvent TagObservationStored(Me, item.Item1)
            Loop
        End Sub
    End Class

End Namespace
