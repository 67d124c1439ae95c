' Stand-in for the NorthernApex shift and tag managers: the shift number and start are worked out
' from the three configured times of day, and OnShiftChange is raised when a boundary passes.
Namespace NorthernApex.CabineTRACK.CWS.Comm

    Public NotInheritable Class ShiftManagerFactory
        Public Shared Function GetInstance(closure As TimeSpan, start As TimeSpan, [end] As TimeSpan) As ShiftManager
            Return New ShiftManager(closure, start, [end])
        End Function
    End Class

    Public Class ShiftManager
        Public Delegate Sub OnShiftChangeDelegate(e As ShiftManager)

        Public Event OnShiftChange As OnShiftChangeDelegate

        Private ReadOnly _boundaries As TimeSpan()
        Private ReadOnly _timer As System.Threading.Timer

        ''' <summary>
        ''' Shift 1 runs from the start time to the end time, shift 2 from the end time to the
        ''' closure, shift 3 from the closure to the next start.
        ''' </summary>
        Public Sub New(closure As TimeSpan, start As TimeSpan, [end] As TimeSpan)
            _boundaries = {start, [end], closure}
            Update(Date.Now)
            _timer = New System.Threading.Timer(AddressOf OnTimer, Nothing, 1000, 1000)
        End Sub

        Public ReadOnly Property ShiftNumber As Integer
        Public ReadOnly Property ShiftStart As Date

        Private Function Update(now As Date) As Boolean
            Dim starts = Enumerable.Range(0, 3).Select(Function(i) now.Date.Add(_boundaries(i))).ToList()
            starts.Add(now.Date.AddDays(-1).Add(_boundaries(2)))
            Dim latest = starts.Where(Function(s) s <= now).Max()
            Dim number = If(starts.IndexOf(latest) = 3, 3, starts.IndexOf(latest) + 1)
            Dim changed = latest <> _ShiftStart
            _ShiftStart = latest
            _ShiftNumber = number
            Return changed
        End Function

        Private Sub OnTimer(state As Object)
            If Update(Date.Now) Then RaiseEvent OnShiftChange(Me)
        End Sub
    End Class

    Public NotInheritable Class TagManagerFactory
        Public Shared Function GetInstance(shiftManager As ShiftManager) As TagManager
            Return New TagManager(shiftManager)
        End Function
    End Class

    ''' <summary>Keeps the tag being worked on in the current shift.</summary>
    Public Class TagManager
        Public Sub New(shiftManager As ShiftManager)
            Me.ShiftManager = shiftManager
        End Sub

        Public ReadOnly Property ShiftManager As ShiftManager
        Public Property CurrentTag As NorthernApex.CabineTRACK.AWC.IAWCTag
    End Class

End Namespace
