' Routes RFID reader callbacks onto the UI thread and keeps the inventory list view and status bar
' current. Each handler re-posts itself with BeginInvoke when called off the UI thread, then acts
' according to _runMode. In Reading mode, tag reads go to AddObservedTag. In Recoding mode, recode
' results go to AddTagToList and a timeout restarts the recode run. AddTagsToList stamps each list
' row with its last-seen time in item.Tag, and UpdateTagAges later fades the row colour from that
' stamp.
Imports NorthernApex
Imports NorthernApex.Controls
Imports NorthernApex.CabineTRACK.CWS.Comm
Imports NorthernApex.CabineTRACK.AWC
Imports NorthernApex.RFID
Imports NorthernApex.RFID.ThingMagic
Imports NorthernApex.Utility
Imports Singletons

Partial Public Class frmMain
    Inherits Form

#Region " Private  VariablesProperties"

#End Region

#Region " Private  Methods"

#Region " RFID Handlers"

    ''' <summary>
    ''' On a reported success, the EPC is checked again by parsing it as an AWC tag, with the first
    ''' word passed apart from the remaining words. If parsing yields Nothing, success becomes False
    ''' and the error text is replaced. Any exception is logged and then Logger.Shutdown is called.
    ''' </summary>
    Private Sub HandleKillTagResponse(M5eDevice As M5eControl, EPC As UInt16(), success As Boolean, [error] As String)
        Try
            If (Me.InvokeRequired) Then
                ' BeginInvoke queues the same call with the same arguments and returns at once;
                ' the queued call runs on the UI thread, where InvokeRequired is False.
                Me.BeginInvoke(New M5eControl.KillTagResponseDelegate(AddressOf HandleKillTagResponse), New Object() {M5eDevice, EPC, success, [error]})
            Else
                If (success) Then
                    If AWCTag.ParseEPC(EPC(0), ArrayEx.GetSubset(EPC, 1, EPC.Length - 1)) Is Nothing Then
                        success = False
                        [error] = ResourceStringReader.GetString(7445)
                    End If
                End If

                Select Case _runMode

                End Select

            End If

        Catch ex As Exception
            Logger.Log(Logger.LogLevel.ErrorException, "Error processing RFID Kill Tag", ex.ToElmahErrorInfo)
            Logger.Shutdown()

        End Try
    End Sub

    Private Sub HandleRecodeResponse(M5eDevice As M5eControl, success As Boolean, ReadTag As WriteTagRecord, [error] As String)
        If (Me.InvokeRequired) Then
            Me.BeginInvoke(New M5eControl.RecodeResponseDelegate(AddressOf HandleRecodeResponse), New Object() {M5eDevice, success, ReadTag, [error]})
        Else
            Select Case _runMode
                Case RunModes.Recoding
                    AddTagToList(success, ReadTag, [error])
            End Select
        End If
    End Sub

    Private Sub HandleRewriteResponse(M5eDevice As M5eControl, success As Boolean, ReadTag As TagRecord, [error] As String)
        If (Me.InvokeRequired) Then
            Me.BeginInvoke(New M5eControl.RewriteResponseDelegate(AddressOf HandleRewriteResponse), New Object() {M5eDevice, success, ReadTag, [error]})
        Else
            Select Case _runMode

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads that arrive in any mode other than Reading are dropped.
    ''' </summary>
    Private Sub HandleRfidTagRead(M5eDevice As M5eControl, IAWCTag As IAWCTag)
        If (Me.InvokeRequired) Then
            Me.BeginInvoke(New M5eControl.RFIDTagReadDelegate(AddressOf HandleRfidTagRead), New Object() {M5eDevice, IAWCTag})
        Else
            Select Case _runMode
                Case RunModes.Reading
                    AddObservedTag(IAWCTag)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Only in Recoding mode does a timeout show a message and start a new recode run; other modes
    ''' ignore it.
    ''' </summary>
    Private Sub HandleRfidProcessTimeout(m5eDevice As M5eControl)
        If (Me.InvokeRequired) Then
            Me.BeginInvoke(New M5eControl.RFIDProcessTimeoutDelegate(AddressOf HandleRfidProcessTimeout), New Object() {m5eDevice})
        Else
            Select Case _runMode
                Case RunModes.Recoding
                    lblMessage.Text = ResourceStringReader.GetString(7577)
                    StartRecodeRun()
            End Select
        End If
    End Sub

#End Region

    Private Sub AddTagsToList(tags As List(Of C1G2.RFIDTag))
        Me.SuspendLayout()
        For Each tag As C1G2.RFIDTag In tags
            Dim epc As String
            If tag.EPCData IsNot Nothing Then
                epc = tag.EPCData.ToString()
            Else
                epc = tag.ToString()
            End If

            Dim item As ListViewItem
            ' With searchAllSubItems False, Find matches only on item Name, which is set to the
            ' EPC text below, so a repeated EPC updates its existing row.
            Dim found As ListViewItem() = lvwInventory.Items.Find(epc, False)
            If found IsNot Nothing AndAlso found.Length > 0 Then
                item = found(0)
                ' The third column counts reads of this EPC; a second read turns "1" into "2".
                item.SubItems(2).Text = (CInt(item.SubItems(2).Text) + 1).ToString()
                item.BackColor = Color.Yellow
                ' item.Tag holds the last-seen time that UpdateTagAges measures from, so a repeat
                ' read resets the fade.
                item.Tag = DateTime.Now
            Else
                Dim awcTag As IAWCTag = TryCast(tag.EPCData, IAWCTag)
                Dim info As String = ""
                Dim record As CWSRFIDRecord = Nothing
                If awcTag IsNot Nothing Then
                    ' A lookup is made only when the EPC data implement IAWCTag; if it fails, the
                    ' info column stays empty.
                    If _coreClient.LookupRFIDRecord(awcTag.ToString(), record, False, DateTime.MinValue) Then
                        info = record.ToString()
                    End If
                End If

                item = New ListViewItem(New String() {epc, info, "1"})
                item.Name = epc
                item.BackColor = Color.Yellow
                item.Tag = DateTime.Now
                item.UseItemStyleForSubItems = True
                ' Inserting at index 0 keeps the newest distinct tag at the top of the list.
                lvwInventory.Items.Insert(0, item)
                ' Counts distinct tags added, not total reads.
                _distinctTagCount += 1
                lblReadTagCount.Text = _distinctTagCount.ToString()
            End If
        Next
        Me.ResumeLayout()
    End Sub

    Private Sub UpdateTagAges()
        Me.SuspendLayout()
        For Each item As ListViewItem In lvwInventory.Items
            If item.Tag IsNot Nothing Then
                Dim lastSeen As DateTime = If(TypeOf item.Tag Is DateTime, DirectCast(item.Tag, DateTime), DateTime.MinValue)
                Dim elapsed As TimeSpan = DateTime.Now - lastSeen
                Dim age As Integer = CInt(elapsed.TotalSeconds)
                ' Rows younger than the first threshold keep their current colour.
                If age >= ResourceValueReader.GetInt32(5264) Then
                    ' Ages beyond a limit are clamped, which bounds fade and so bounds how far
                    ' green and blue drop.
                    If age > ResourceValueReader.GetInt32(5268) Then
                        age = ResourceValueReader.GetInt32(5272)
                    End If
                    ' fade grows linearly with age; alpha and red stay fixed while green and blue
                    ' are each reduced by a factor times fade.
                    Dim fade As Double = (age - ResourceValueReader.GetInt32(5276)) / ResourceValueReader.GetDouble(5280)
                    Dim alpha As Integer = ResourceValueReader.GetInt32(5288)
                    Dim red As Integer = ResourceValueReader.GetInt32(5292)
                    Dim green As Integer = ResourceValueReader.GetInt32(5296) - CInt(ResourceValueReader.GetDouble(5300) * fade)
                    Dim blue As Integer = ResourceValueReader.GetInt32(5308) - CInt(ResourceValueReader.GetDouble(5312) * fade)
                    item.BackColor = Color.FromArgb(alpha, red, green, blue)
                    ' Clearing item.Tag at a set age stops later passes from touching the row, so
                    ' its last colour stays.
                    If age = ResourceValueReader.GetInt32(5320) Then
                        item.Tag = Nothing
                    End If
                End If
            End If
        Next
        Me.ResumeLayout()
    End Sub

    Private Sub RefreshControlStates()
        ' Controls are enabled only while Idle or Paused.
        Dim enabled As Boolean = _runMode = RunModes.Idle OrElse _runMode = RunModes.Paused
        _coreClient.SetControlState(enabled, ResourceValueReader.GetInt32(5336) <> 0, Me.StationName)
    End Sub

    Private Sub UpdateStatusDisplay()
        Dim connected As Boolean = False
        Dim pending As Integer = 0
        If _coreClient IsNot Nothing Then
            connected = _coreClient.IsConnected
            pending = _coreClient.PendingCount
        End If
        ' The status text shows the connected or disconnected wording, and the pending count is
        ' appended only when it is above zero.
        Dim status As String = String.Format(ResourceStringReader.GetString(7600), If(connected, ResourceStringReader.GetString(7636), ResourceStringReader.GetString(7619)))
        If pending > 0 Then
            status = status & String.Format(ResourceStringReader.GetString(7651), pending)
        End If
        tsslCoreStatus.Text = status
        ' Green on white when connected; yellow on black otherwise, including when _coreClient is
        ' Nothing.
        tsslCoreStatus.BackColor = If(connected, Color.Green, Color.Yellow)
        tsslCoreStatus.ForeColor = If(connected, Color.White, Color.Black)
    End Sub

    ''' <summary>
    ''' The handlers above choose their actions from _runMode, so mode changes go through here to
    ''' keep the display in step.
    ''' </summary>
    Private Sub SetRunMode(mode As RunModes)
        _runMode = mode
        UpdateRunModeDisplay()
    End Sub

#End Region

End Class
