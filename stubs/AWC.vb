' Stand-in for the NorthernApex EPC encodings and the AWC tag format. The layout is this
' stand-in's own, the plainest that carries what the station reads. An AWC EPC is a header word
' followed by data words, written in hex:
'   header: high byte A6 (AWC96, 6 words) or A8 (AWC128, 8 words), low byte the process code;
'   data bits, from the first: EC number (6), the tag id's two characters (6 each: 0-9, then
'   A-Z), its nine-digit serial (30), the item number (32 in AWC96, 64 in AWC128).
Namespace NorthernApex.RFID.EPCglobal.TDS

    Public MustInherit Class EPCEncoding
        ''' <summary>The EPC in hex.</summary>
        Public MustOverride ReadOnly Property EPC As String
    End Class

End Namespace

Namespace NorthernApex.CabineTRACK.AWC

    Public Enum ProcessCodes As Byte
        None = 0
    End Enum

    Public Interface IAWCTag
        ReadOnly Property EPC As String
        ReadOnly Property TagId As String
        ReadOnly Property ItemNumber As Long
        ReadOnly Property ProcessCode As ProcessCodes
        ReadOnly Property EcNumber As String
    End Interface

    Public MustInherit Class AWCTag
        Inherits NorthernApex.RFID.EPCglobal.TDS.EPCEncoding
        Implements IAWCTag

        Private Const Characters As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Private ReadOnly _header As Integer
        Private ReadOnly _bits As String

        Protected Sub New(header As Integer, itemBits As Integer, tagId As String, itemNumber As Long, processCode As ProcessCodes, ecNumber As Integer)
            _header = (header << 8) Or processCode
            _bits = Bits(ecNumber, 6) & Bits(Characters.IndexOf(tagId(0)), 6) & Bits(Characters.IndexOf(tagId(1)), 6) &
                Bits(CLng(tagId.Substring(2)), 30) & Bits(itemNumber, itemBits)
        End Sub

        Protected Sub New(header As UInt16, data() As UInt16)
            _header = header
            _bits = String.Concat(data.Select(Function(w) Bits(w, 16)))
        End Sub

        ''' <summary>The tag the EPC words hold, or Nothing when they are no AWC tag.</summary>
        Public Shared Function ParseEPC(header As UInt16, data() As UInt16) As IAWCTag
            Dim tag As AWCTag = Nothing
            If header >> 8 = &HA6 AndAlso data.Length = 5 Then tag = New AWC96(header, data)
            If header >> 8 = &HA8 AndAlso data.Length = 7 Then tag = New AWC128(header, data)
            If tag Is Nothing OrElse tag.Field(6, 6) >= 36 OrElse tag.Field(12, 6) >= 36 Then Return Nothing
            Return tag
        End Function

        ''' <summary>Parses an EPC in hex; Nothing when it is no AWC tag.</summary>
        Public Shared Function ParseEPC(epc As String) As IAWCTag
            If epc.Length Mod 4 <> 0 OrElse epc.Length < 8 OrElse Not epc.All(AddressOf Uri.IsHexDigit) Then Return Nothing
            Dim words = Enumerable.Range(0, epc.Length \ 4).Select(Function(i) Convert.ToUInt16(epc.Substring(i * 4, 4), 16)).ToArray()
            Return ParseEPC(words(0), words.Skip(1).ToArray())
        End Function

        Private Shared Function Bits(value As Long, count As Integer) As String
            Return Convert.ToString(value, 2).PadLeft(count, "0"c)
        End Function

        Private Function Field(start As Integer, count As Integer) As Long
            Return Convert.ToInt64(_bits.Substring(start, count), 2)
        End Function

        Public Overrides ReadOnly Property EPC As String Implements IAWCTag.EPC
            Get
                Dim words = Enumerable.Range(0, _bits.Length \ 16).Select(Function(i) Convert.ToInt32(_bits.Substring(i * 16, 16), 2))
                Return _header.ToString("X4") & String.Concat(words.Select(Function(w) w.ToString("X4")))
            End Get
        End Property

        Public ReadOnly Property TagId As String Implements IAWCTag.TagId
            Get
                Return Characters(CInt(Field(6, 6))) & Characters(CInt(Field(12, 6))) & Field(18, 30).ToString("D9")
            End Get
        End Property

        Public ReadOnly Property ItemNumber As Long Implements IAWCTag.ItemNumber
            Get
                Return Field(48, _bits.Length - 48)
            End Get
        End Property

        Public ReadOnly Property ProcessCode As ProcessCodes Implements IAWCTag.ProcessCode
            Get
                Return CType(_header And &HFF, ProcessCodes)
            End Get
        End Property

        Public ReadOnly Property EcNumber As String Implements IAWCTag.EcNumber
            Get
                Return Field(0, 6).ToString("D2")
            End Get
        End Property

        ''' <summary>The tag id, the key the core service knows the tag by.</summary>
        Public Overrides Function ToString() As String
            Return TagId
        End Function
    End Class

    Public Class AWC96
        Inherits AWCTag

        Public Sub New(tagId As String, itemNumber As Integer, processCode As ProcessCodes, ecNumber As Integer)
            MyBase.New(&HA6, 32, tagId, itemNumber, processCode, ecNumber)
        End Sub

        Friend Sub New(header As UInt16, data() As UInt16)
            MyBase.New(header, data)
        End Sub
    End Class

    Public Class AWC128
        Inherits AWCTag

        Public Sub New(tagId As String, itemNumber As Long, processCode As ProcessCodes, ecNumber As Integer)
            MyBase.New(&HA8, 64, tagId, itemNumber, processCode, ecNumber)
        End Sub

        Friend Sub New(header As UInt16, data() As UInt16)
            MyBase.New(header, data)
        End Sub
    End Class

End Namespace
