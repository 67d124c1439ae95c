' Recode tab of the main form: a scanned tag's row sits at the top of lsvRecodeRecords, the
' add-record click puts the form in PendingRecode, and the write click starts a tag write in
' Recoding mode. ValidateManufacturingNumber fills _currentRecord, which the write click and the
' row handlers then use with _currentTag. AddTagToList and RecordTagPair take write outcomes, mark
' rows keyed by the original EPC, publish observations and count successes in _readCount. _runMode
' gates the write step.
Imports NorthernApex.CabineTRACK.AWC
Imports NorthernApex.CabineTRACK.CWS.Comm
Imports NorthernApex.RFID.ThingMagic
Imports NorthernApex.RFID.ThingMagic.C1G2
Imports NorthernApex.RFID.ThingMagic.Utilities

Partial Public Class frmMain
    Inherits Form

#Region "Members"

#End Region

#Region "Event Handlers"

    Private Sub OnAddRecordClicked(sender As Object, e As EventArgs)
        lblRecodeScanTagDescription.Text = Nothing
        lblRecodeScanTagTagID.Text = Nothing

        ' The scanned tag's row is the newest one, at index 0. With no scanned tag there is no row
        ' to recode.
        If _currentTag Is Nothing Then Return
        ' Row 0 is the latest inserted row, since AddTagToList and AddObservedTag both insert at
        ' index 0.
        Dim n As ListViewItem = lsvRecodeRecords.Items(0)
        n.ImageIndex = WriteTagResult.Pass
        n.SubItems(1).Text = ""
        n.SubItems(2).Text = Message.GetString(2475)

        ' The write click only acts in this mode, so it must be set here first.
        SetRunMode(RunModes.PendingRecode)
    End Sub

    Private Sub OnCancelClicked(sender As Object, e As EventArgs)
        tbcRecodeSteps.SelectedIndex = 0
        SetRunMode(RunModes.Idle)
    End Sub

    Private Sub OnSaveRecordClicked(sender As Object, e As EventArgs)
        ' The mode drops to Idle before the null check, so even with no tag a save ends any
        ' pending recode.
        SetRunMode(RunModes.Idle)

        If _currentTag Is Nothing Then Return
        Dim k As ListViewItem = lsvRecodeRecords.Items(0)
        k.ImageIndex = WriteTagResult.Saved
        k.SubItems(1).Text = ""
        k.SubItems(2).Text = Message.GetString(5931)

        txtRecodeNewManufacturingNumber.Text = Nothing
        lblRecodeScanTagTagID.Text = Nothing
        lblRecodeScanTagDescription.Text = Nothing
        tbcRecodeSteps.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Both _currentTag and _currentRecord are read without checks here, so validation and a scan
    ''' must come first.
    ''' </summary>
    Private Sub OnWriteTagClicked(sender As Object, e As EventArgs)
        If _runMode <> RunModes.PendingRecode Then
            Return
        End If

        ' A Boolean comes back only when the tag is neither AWC96 nor AWC128. The parsed number
        ' itself is discarded; only its type is checked.
        If TypeOf GetAwcTagValue(_currentTag.EPCData, _currentRecord.ItemNumber) Is Boolean Then
            MessageBox.Show(Message.GetString(5974), _
                            Message.GetString(6104), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ProcessTagWrite(_currentTag, _currentRecord.ItemNumber, CByte(_currentRecord.ProcessCode))
    End Sub

#End Region

#Region "Private Methods"

    Private Function GetAwcTagValue(ByVal epcData As NorthernApex.RFID.EPCglobal.TDS.EPCEncoding, ByVal itemNumber As String) As Object
        ' DirectCast throws if the encoding does not implement IAWCTag rather than falling through
        ' to False.
        Dim tag = DirectCast(epcData, NorthernApex.CabineTRACK.AWC.IAWCTag)

        If TypeOf tag Is AWC96 Then
            ' For example, item number "1234" gives an Int32 for a 96-bit tag and an Int64 for a
            ' 128-bit tag. Parse throws on text that is not a whole number.
            Return Int32.Parse(itemNumber)
        ElseIf TypeOf tag Is AWC128 Then
            Return Int64.Parse(itemNumber)
        End If

        Return False
    End Function

    Protected Function ValidateManufacturingNumber(Ctrl As Control) As Boolean
        lblRecodeNewItemNumDescription.Text = Nothing

        If String.IsNullOrWhiteSpace(Ctrl.Text) Then
            Return False
        End If

        Dim item = Ctrl.Text.Trim()
        ' The previous record is dropped on every non-blank check, so a failed lookup leaves
        ' _currentRecord as Nothing.
        _currentRecord = Nothing

        ' Only text with the prefix from message 6153 is looked up; anything else fails
        ' validation.
        If item.StartsWith(Message.GetString(6153)) Then
            If CWSRFIDHelper.ReadByItemNumber(_coreClient, item, _currentRecord) Then
                lblRecodeNewItemNumDescription.Text = String.Format(Message.GetString(6196), _currentRecord.ItemNumber, _currentRecord.BeltDesc)
                Return True
            End If
        End If

        Return False
    End Function

    Private Sub ResetScanState(clearItemNumber As Boolean)
        ' The protocol is switched before the mode changes so the next reads use it.
        Dim found As Boolean = _readerControl.SetCurrentProtocol(5)

        SetRunning(True)
        SetRunMode(RunModes.Recoding)

        If clearItemNumber Then
            txtRecodeNewManufacturingNumber.Text = Nothing
            lblRecodeNewItemNumDescription.Text = Nothing
        End If
    End Sub

    Private Sub ProcessTagWrite(tag As RFIDTag, itemNumber As String, processCode As Byte)
        SetRunning(True)
        SetRunMode(RunModes.Recoding)
        ' The process code comes in as a byte and is cast back to the ProcessCodes enum for the
        ' write.
        M5eControlHelper.WriteMemory(_readerControl, tag, itemNumber, CType(processCode, NorthernApex.CabineTRACK.AWC.ProcessCodes))
    End Sub


    Private Sub AddTagToList(success As Boolean, ByVal record As WriteTagRecord, [error] As String)
        If record Is Nothing Then Return

        Dim other As ListViewItem

        ' Rows are keyed by the original tag's EPC, so repeated outcomes for one tag update a
        ' single row.
        If lsvRecodeRecords.Items.ContainsKey(record.OriginalTag.EPC) = False Then
            ' The first column shows the TagId when one is set, else the EPC.
            If String.IsNullOrEmpty(record.OriginalTag.TagId) Then
                other = New ListViewItem(New String() {record.OriginalTag.EPC, "", [error]})
            Else
                other = New ListViewItem(New String() {record.OriginalTag.TagId, "", [error]})
            End If

            other.Name = record.OriginalTag.EPC
            lsvRecodeRecords.Items.Insert(0, other)
        Else
            other = lsvRecodeRecords.Items(record.OriginalTag.EPC)
        End If

        If success Then
            other.ImageIndex = WriteTagResult.Pass
            ' The second column gets the recoded tag's TagId, while the row keeps the original EPC
            ' as its key.
            other.SubItems(1).Text = record.Tag.TagId
            other.SubItems(2).Text = Message.GetString(6219)

            'Record the tag that we just passed in the history
            MoveListItemToTop(lsvRecodeRecords, other)

            PublishTagObservation(DirectCast(record.Tag, IAWCTag), TagObservation.ObservationType.Recoded)

            _readCount += 1
            ' ResetScanState sets Recoding and running, and the next line overrides the mode to
            ' Idle, leaving the reader running.
            ResetScanState(False)
            SetRunMode(RunModes.Idle)

            txtRecodeNewManufacturingNumber.Text = Nothing
            lblRecodeScanTagTagID.Text = Nothing
            lblRecodeScanTagDescription.Text = Nothing
            tbcRecodeSteps.SelectedIndex = 0
        Else
            ' A failure keeps the second column as it was and puts the error in the third.
            other.ImageIndex = WriteTagResult.Fail
            other.SubItems(2).Text = [error]
        End If
    End Sub

    Private Sub MoveListItemToTop(listView As ListView, lvi As ListViewItem)
        ' The row itself is moved to the top: removed from the list first, then inserted. A
        ' clone of it shows no sub-item text under Mono.
        listView.Items(lvi.Index).Remove()
        listView.Items.Insert(0, lvi)
    End Sub

    Private Sub AddObservedTag(tag As IAWCTag)
        Dim other As ListViewItem

        ' A tag already in the list is neither re-added nor published again.
        If lsvRecodeRecords.Items.ContainsKey(tag.EPC) Then
            Return
        End If

        other = New ListViewItem(New String() {tag.EPC, "", ""})
        other.Name = tag.EPC
        other.ImageIndex = WriteTagResult.NotProcessed
        lsvRecodeRecords.Items.Insert(0, other)

        PublishTagObservation(tag, TagObservation.ObservationType.Encoded)
    End Sub

    Private Sub RecordTagPair(originalTag As IAWCTag, recodedTag As IAWCTag, success As Boolean, [error] As String)
        If success Then
            PublishTagObservation(originalTag, TagObservation.ObservationType.Encoded)
            PublishTagObservation(recodedTag, TagObservation.ObservationType.Recoded)

            _readCount += 1
            ' Clearing the tag makes the add and save clicks return early until a new tag is
            ' scanned.
            _currentTag = Nothing
        End If

        SetRunning(True)

        ' The reset is skipped while _expectedReadCount is zero.
        If _expectedReadCount > 0 And _readCount >= _expectedReadCount Then
            ' For example, with _expectedReadCount 3, the third success gives _readCount 3 and
            ' triggers the reset, which also clears the item number.
            ResetScanState(True)
        End If
    End Sub

#End Region

End Class
