' Stand-in for the ThingMagic M5e-class RFID reader and its NorthernApex control, a device these
' machines lack. Its port is a text file, the reader's field: one EPC in hex a line. While the
' file is there the reader is connected, and its thread reads the file every cycle and raises
' what lies there. It has no antenna to pause: Pause, Resume and StartReading only keep the
' state that IsIdle and IsReadComplete report.
Imports NorthernApex.CabineTRACK.AWC

Namespace NorthernApex.RFID.ThingMagic.C1G2

    Public Class RFIDTag
        Public Sub New(epc As String)
            Me.EPC = epc
            EPCData = TryCast(AWCTag.ParseEPC(epc), NorthernApex.RFID.EPCglobal.TDS.EPCEncoding)
        End Sub

        Public ReadOnly Property EPC As String

        ''' <summary>The AWC tag the EPC holds; Nothing for any other tag.</summary>
        Public ReadOnly Property EPCData As NorthernApex.RFID.EPCglobal.TDS.EPCEncoding

        Public Overrides Function ToString() As String
            Return EPC
        End Function
    End Class

End Namespace

Namespace NorthernApex.RFID.ThingMagic

    Public Enum ThingMagicHardwareTarget
        Both
    End Enum

    Public Enum Antennas
        Antenna1 = 1
        Antenna2 = 2
        Both = 3
    End Enum

    Public Class ReaderInformation
    End Class

    Public Class TagRecord
    End Class

    Public Class WriteTagRecord
        Public Property OriginalTag As IAWCTag
        Public Property Tag As IAWCTag
    End Class

    Public NotInheritable Class M5eControlFactory
        Public Shared Function GetInstance() As M5eControl
            Return New M5eControl()
        End Function
    End Class

    Public NotInheritable Class M5eControlHelper
        ''' <summary>
        ''' Recodes the tag: its line in the field file gets the EPC with the new item number and
        ''' process code, and the reader answers through OnRecodeResponse.
        ''' </summary>
        Public Shared Sub WriteMemory(reader As M5eControl, tag As C1G2.RFIDTag, itemNumber As String, processCode As ProcessCodes)
            reader.Recode(tag, itemNumber, processCode)
        End Sub
    End Class

    Public Class M5eControl
        Inherits NorthernApex.Threading.ThreadManager

        Public Enum CtrlState
            Idle
        End Enum

        Public Delegate Sub ConnectionStatusChangedDelegate(connectionestablished As Boolean)
        Public Delegate Sub ReaderInformationChangeDelegate(sender As M5eControl, r As ReaderInformation)
        Public Delegate Sub StatusChangeDelegate(sender As M5eControl, status As CtrlState)
        Public Delegate Sub RFIDProcessTimeoutDelegate(m5eDevice As M5eControl)
        Public Delegate Sub RFIDTagsReadDelegate(sender As M5eControl, tags As List(Of C1G2.RFIDTag))
        Public Delegate Sub TagWriteResponseDelegate(sender As Object, r As WriteTagRecord)
        Public Delegate Sub KillTagResponseDelegate(m5eDevice As M5eControl, epc As UInt16(), success As Boolean, [error] As String)
        Public Delegate Sub RecodeResponseDelegate(m5eDevice As M5eControl, success As Boolean, readTag As WriteTagRecord, [error] As String)
        Public Delegate Sub RewriteResponseDelegate(m5eDevice As M5eControl, success As Boolean, readTag As TagRecord, [error] As String)
        Public Delegate Sub RFIDTagReadDelegate(m5eDevice As M5eControl, tag As IAWCTag)

        Public Event M5eConnectionStatusChanged As ConnectionStatusChangedDelegate
        Public Event M5eReaderInformationChange As ReaderInformationChangeDelegate
        Public Event M5eStatusChange As StatusChangeDelegate
        Public Event M5eRFIDProcessTimeout As RFIDProcessTimeoutDelegate
        Public Event M5eRFIDTagsRead As RFIDTagsReadDelegate
        Public Event M5eTagWriteResponse As TagWriteResponseDelegate
        Public Event M5eKillTagResponse As KillTagResponseDelegate
        Public Event OnRecodeResponse As RecodeResponseDelegate
        Public Event OnRewriteResponse As RewriteResponseDelegate
        Public Event M5eRFIDTagRead As RFIDTagReadDelegate

        Private ReadOnly _lock As New Object()
        Private _connected As Boolean
        Private _reading As Boolean
        Private _cyclesLeft As Integer

        Public Property Antennas As Antennas
        Public Property ReadPower As Integer
        Public Property Region As String
        Public Property Protocol As Integer
        Public ReadOnly Property PortName As String
        Public ReadOnly Property IsOpen As Boolean

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return _connected
            End Get
        End Property

        Public ReadOnly Property ConnectionString As String
            Get
                Return If(_connected, PortName, "")
            End Get
        End Property

        ''' <summary>No read under way: paused, or the reads that StartReading asked for are done.</summary>
        Public ReadOnly Property IsIdle As Boolean
            Get
                Return Not _reading
            End Get
        End Property

        ''' <summary>Opens the field file that the station's ReaderPort setting names.</summary>
        Public Overrides Sub Start()
            OpenSerial(NorthernApex.CodeFramework.Application.Data("ReaderPort"))
            Connect()
            MyBase.Start()
        End Sub

        Public Sub OpenSerial(port As String)
            _PortName = port
            _IsOpen = True
        End Sub

        Public Sub OpenFTDI(port As String)
            OpenSerial(port)
        End Sub

        Public Sub Connect()
            SetConnected(IsOpen AndAlso File.Exists(PortName))
        End Sub

        Public Function Disconnect(timeout As Integer) As Boolean
            _IsOpen = False
            SetConnected(False)
            Return True
        End Function

        Public Sub SetRegion(region As String)
            Me.Region = region
        End Sub

        Public Sub SetDefaultRegion(region As String)
            Me.Region = region
        End Sub

        Public Function SetCurrentProtocol(protocol As Integer) As Boolean
            Me.Protocol = protocol
            Return True
        End Function

        Public Sub ConfigureReadPower(power As Integer)
            ReadPower = power
        End Sub

        Public Function Pause(target As ThingMagicHardwareTarget) As Boolean
            _reading = False
            Return True
        End Function

        Public Sub [Resume](target As ThingMagicHardwareTarget)
            _cyclesLeft = 0
            _reading = True
        End Sub

        ''' <summary>Reads for the given number of cycles, then goes idle.</summary>
        Public Sub StartReading(cycles As Integer)
            _cyclesLeft = cycles
            _reading = True
        End Sub

        Public Function IsReadComplete(cycles As Integer) As Boolean
            Return _cyclesLeft = 0
        End Function

        Private Sub SetConnected(connected As Boolean)
            If connected = _connected Then Return
            _connected = connected
            RaiseEvent M5eConnectionStatusChanged(connected)
        End Sub

        Protected Overrides Sub Cycle()
            SyncLock _lock
                If IsOpen Then SetConnected(File.Exists(PortName))
                If Not _connected Then Return
                Dim tags = File.ReadAllLines(PortName).Select(Function(l) l.Trim()).Where(Function(l) l <> "").Select(Function(l) New C1G2.RFIDTag(l)).ToList()
                RaiseEvent M5eRFIDTagsRead(Me, tags)
                For Each tag In tags.Where(Function(t) t.EPCData IsNot Nothing)
                    RaiseEvent M5eRFIDTagRead(Me, DirectCast(tag.EPCData, IAWCTag))
                Next
                If _cyclesLeft > 0 Then
                    _cyclesLeft -= 1
                    If _cyclesLeft = 0 Then _reading = False
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Writes the recoded tag over its line. A reader that is not connected never answers,
        ''' and the process times out.
        ''' </summary>
        Friend Sub Recode(tag As C1G2.RFIDTag, itemNumber As String, processCode As ProcessCodes)
            SyncLock _lock
                If Not _connected Then
                    RaiseEvent M5eRFIDProcessTimeout(Me)
                    Return
                End If
                Dim original = DirectCast(tag.EPCData, IAWCTag)
                Dim recoded As IAWCTag
                If TypeOf original Is AWC96 Then
                    recoded = New AWC96(original.TagId, Integer.Parse(itemNumber), processCode, CInt(original.EcNumber))
                Else
                    recoded = New AWC128(original.TagId, Long.Parse(itemNumber), processCode, CInt(original.EcNumber))
                End If
                Dim record As New WriteTagRecord With {.OriginalTag = original, .Tag = recoded}
                Dim lines = File.ReadAllLines(PortName)
                Dim index = Array.FindIndex(lines, Function(l) String.Equals(l.Trim(), tag.EPC, StringComparison.OrdinalIgnoreCase))
                If index < 0 Then
                    RaiseEvent OnRecodeResponse(Me, False, record, "Tag " & original.TagId & " is not in the reader's field.")
                    Return
                End If
                lines(index) = recoded.EPC
                File.WriteAllLines(PortName, lines)
                RaiseEvent OnRecodeResponse(Me, True, record, "")
            End SyncLock
        End Sub
    End Class

End Namespace
