' Handles events raised by the RFID reader control, the core client and the shift manager, and
' refreshes the form's labels and button from the current tag and the read counts. Each event
' handler checks InvokeRequired and, when called off the UI thread, re-posts itself through
' BeginInvoke with a matching delegate so the work runs on the form's thread. Tag reads are routed
' by the shared _runMode field: recode scanning passes them to ProcessTagReads, read mode adds
' them to a list, and other modes ignore them. Shift changes re-run the current mode only after
' the form's controls validate.
Option Strict On
Option Explicit On

Imports NorthernApex.Logger
Imports NorthernApex.RFID.EPCglobal
Imports NorthernApex.RFID.ThingMagic
Imports NorthernApex.CabineTRACK.CWS.Comm.Construct
Imports NorthernApex.CabineTRACK.AWC
Imports NorthernApex.CabineTRACK.CWS.Comm
Imports NorthernApex.Windows.Forms

Partial Public Class frmMain
    Inherits Form


    ''' <summary>
    ''' Refreshes the last-read label, message label, count label and rewrite button for the modes
    ''' that show them; ReadTags and every other mode return before any control is touched.
    ''' </summary>
    Private Sub RunCurrentMode()

        Dim lblLastRead As Label,
            lblValidTags As Label,
            lbltoRecodeEC As Label,
            btnRewrite As Button

        'establish some base values first
        Select Case Me._runMode
            Case RunModes.Idle,
                RunModes.RecodeScanTags,
                RunModes.TagInitialization

                ' These four locals are assigned only in this branch, so every later use depends
                ' on the other cases exiting first.
                lblLastRead = Me.lblLastTagIdValue
                lblValidTags = Me.lblMessageValue
                lbltoRecodeEC = Me.lblCountStatus
                btnRewrite = Me.btnWriteTag

            Case RunModes.ReadTags
                Exit Sub

            Case Else
                Exit Sub

        End Select

        ' Stays False unless a current tag is found, which leaves the rewrite button unchecked
        ' when there is no tag or reading it throws.
        Dim ecToConfigure As Boolean = False

        Try

            Dim tag As IAWCTag = Me._tagManager.CurrentTag

            If tag IsNot Nothing Then

                Dim tagEc As String = tag.EcNumber

                ' When formatting is on, every occurrence of the blank tag value in the EC number
                ' is replaced with the test EC before it is shown.
                If Me._formatTagIds Then
                    tagEc = tagEc.Replace(Strings.ConfigurationSetting.BlankTagValue, Configuration.TEST_EC)
                End If

                lblLastRead.WriteSafeControlText(tagEc)
                ecToConfigure = True
            Else
                lblLastRead.WriteSafeControlText("")
            End If

            ' A successful pass clears any earlier error text and restores the black colour that
            ' the catch block may have changed.
            lblValidTags.WriteSafeControlText(Nothing)

            lblValidTags.WriteSafeControlForeColor(Color.Black)

        Catch ex As Exception
            ' A failure while reading the current tag is shown in red on the message label instead
            ' of propagating; the progress label and the button below are still updated.
            lblValidTags.WriteSafeControlText(ex.Message)
            lblValidTags.WriteSafeControlForeColor(Color.Red)
        End Try

        UpdateProgressLabel(lbltoRecodeEC)

        'can we show the rewrite button
        btnRewrite.WriteSafeControlChecked(ecToConfigure)

    End Sub

    ''' <summary>
    ''' Writes the read-count text onto the given label, choosing how many values to format from
    ''' _readCount and _expectedReadCount.
    ''' </summary>
    Private Sub UpdateProgressLabel(lbl As Label)

        ' At an expected total of zero or below only the read count is shown. Below
        ' the total, the remaining count is also passed, e.g. 7 read of 10 leaves 3.
        If Me._expectedReadCount > 0 Then
            If Me._readCount < Me._expectedReadCount Then
                lbl.WriteSafeControlText(String.Format("", Me._readCount, Me._expectedReadCount, Me._expectedReadCount - Me._readCount))
                Return
            End If
            ' Reached when reads meet or exceed the total, e.g. 12 read of 10, so no remaining
            ' count is passed.
            lbl.WriteSafeControlText(String.Format("", Me._readCount, Me._expectedReadCount))
            Return
        End If

        lbl.WriteSafeControlText(String.Format("", Me._readCount))

    End Sub

    Private Sub OnShiftChanged(e As ShiftManager)

        Try
            ' BeginInvoke queues this same handler on the UI thread and returns without waiting,
            ' so the raising thread is not blocked; on the queued call InvokeRequired is False and
            ' the else branch runs.
            If Me.InvokeRequired Then

                Dim d As New ShiftManager.OnShiftChangeDelegate(AddressOf OnShiftChanged)
                Me.BeginInvoke(d, New Object() {e})
            Else
                UpdateShiftStatus()

                ' The shift status is refreshed either way, but the mode is re-run only when the
                ' validator accepts the form's controls.
                If Me._validator.Validate(Me.Controls) Then
                    RunCurrentMode()
                End If
            End If
        Catch ex As Exception
            LoggerBase.Log(LogLevel.Warning, "An exception occurred while handling the shift change.", ex)
        End Try

    End Sub


    'maintains what we do with each tag for readiness
    Private Sub UpdateScanState()

        ' RecodeScanTags resets scan state with False and ReadTags restarts the read mode; any
        ' other mode leaves scan state untouched.
        Select Case Me._runMode
            Case RunModes.RecodeScanTags
                ResetScanState(False)
            Case RunModes.ReadTags
                RunReadTagsMode()

        End Select

    End Sub

    Private Sub ApplyConnectionSettings()

        ' Scan state is brought in line with the current mode before the core client is
        ' reconfigured with the station settings.
        UpdateScanState()

        Me._coreClient.Configure(True, True, Me.StationSettings)

    End Sub


    Private Sub OnConnectionStatusChanged(ByVal sender As Object, ByVal connectionestablished As Boolean)

        Try
            If Me.InvokeRequired Then

                Dim d As New CoreClientControl.ConnectionStatusChangedDelegate(AddressOf OnConnectionStatusChanged)
                Me.BeginInvoke(d, New Object() {sender, connectionestablished})
            Else
                ' The label shows the station, reader and site identifiers from the application
                ' configuration whether the connection was established or lost; the flag itself is
                ' not read here.
                Me.lblStationConfig.WriteSafeControlText(String.Format("Connecting the Station Config - {0}, {1}, {2}.", App.Configuration.StationID, App.Configuration.ReaderID, App.Configuration.SiteID))
                UpdateStatusDisplay()
            End If
        Catch ex As Exception
            LoggerBase.Log(LogLevel.Fine, "Issue in Connect.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' This handler and the stored handler below only refresh the status display; the tag ID is
    ''' carried through the marshaled call but not otherwise used.
    ''' </summary>
    Private Sub OnTagObservationSent(ByVal sender As Object, ByVal tagID As Integer)

        Try

            If Me.InvokeRequired Then
                Dim d As New CoreClientControl.TagObservationSentDelegate(AddressOf OnTagObservationSent)
                Me.BeginInvoke(d, New Object() {sender, tagID})
            Else
                UpdateStatusDisplay()
            End If

        Catch ex As Exception
            LoggerBase.Log(LogLevel.Warning, "An exception occurred while updating run mode due to tag submission.", ex)
        End Try

    End Sub

    Private Sub OnTagObservationStored(ByVal sender As Object, ByVal tagid As Integer)

        Try
            If Me.InvokeRequired Then
                Dim d As New CoreClientControl.TagObservationStoredDelegate(AddressOf OnTagObservationStored)
                Me.BeginInvoke(d, New Object() {sender, tagid})
            Else
                UpdateStatusDisplay()
            End If
        Catch ex As Exception
            LoggerBase.Log(LogLevel.Warning, "An exception occurred while updating run mode due to tag update response.", ex)
        End Try

    End Sub

    Private Sub OnM5eConnectionChanged(ByVal connectionestablished As Boolean)

        Try
            If Me.InvokeRequired Then
                Dim d As New M5eControl.ConnectionStatusChangedDelegate(AddressOf OnM5eConnectionChanged)
                Me.BeginInvoke(d, New Object() {connectionestablished})
            Else
                ' On the UI thread the status label is refreshed first, then the base connection
                ' handling runs, then the control states are refreshed.
                UpdateStatusLabel()
                ReaderConnectionStatusChangeBase()
                RefreshControlStates()
            End If

        Catch ex As Exception
            LoggerBase.Log(LogLevel.Fine, "An issue occurred during connection of the reader { 0}.", ex.Message)

        End Try


    End Sub

    Private Sub OnM5eStatusChanged(ByVal sender As M5eControl, ByVal status As M5eControl.CtrlState)

        Try

            If Me.InvokeRequired Then

                Dim d As New M5eControl.StatusChangeDelegate(AddressOf OnM5eStatusChanged)
                Me.BeginInvoke(d, New Object() {sender, status})

            Else

                ' Any reader status change rebuilds the layout; the status value passed in is not
                ' examined.
                InitializeLayout()

            End If

        Catch ex As Exception
            LoggerBase.Log(LogLevel.Fine, "", ex.Message)
        End Try

    End Sub

    Private Sub OnReaderInformationChanged(ByVal sender As M5eControl, ByVal r As ReaderInformation)

        Try
            If Me.InvokeRequired Then
                Dim d As New M5eControl.ReaderInformationChangeDelegate(AddressOf OnReaderInformationChanged)
                Me.BeginInvoke(d, New Object() {sender, r})
            End If
        Catch ex As Exception
            LoggerBase.Log(LogLevel.Fine, "Issue recording {0}", ex.Message)
        End Try

    End Sub

    Private Sub OnRFIDTagsRead(sender As M5eControl, Tags As List(Of NorthernApex.RFID.ThingMagic.C1G2.RFIDTag))

        Try

            If Me.InvokeRequired Then
                Dim d As New M5eControl.RFIDTagsReadDelegate(AddressOf OnRFIDTagsRead)
                Me.BeginInvoke(d, New Object() {sender, Tags})
            Else

                ' Reads are dispatched by run mode: recode-scan reads go to ProcessTagReads, plain
                ' reads are added to the list, and the recode, kill and rewrite modes, Idle and
                ' any unlisted mode drop them.
                Select Case Me._runMode

                    Case RunModes.RecodeDecision,
                        RunModes.RecodeEnterMFRNumber,
                        RunModes.RecodeWriteTag,
                        RunModes.KillTags,
                        RunModes.ReadTagForKill,
                        RunModes.RewriteTags,
                        RunModes.ReadTagForRewrite

                        'pass

                    Case RunModes.RecodeScanTags
                        ProcessTagReads(Tags)

                    Case RunModes.ReadTags
                        AddTagsToList(Tags)

                        'no current action
                    Case RunModes.Idle
                        Exit Sub


                    Case Else
                        'others that need not change anything at all
                End Select


            End If

        Catch ex As Exception
            ' Exceptions from processing reads are logged at Fine level and not rethrown to the
            ' reader control.
            LoggerBase.Log(LogLevel.Fine, "An error occurred while parsing tags.", ex.Message)
        End Try

    End Sub

    Private Sub OnTagWriteResponse(sender As Object, r As WriteTagRecord)

        Try
            ' Follows the same marshaling pattern as the other handlers; a call already on the UI
            ' thread returns without further work, and any exception is discarded without logging.
            If Me.InvokeRequired Then
                Dim d As New M5eControl.TagWriteResponseDelegate(AddressOf OnTagWriteResponse)
                Me.BeginInvoke(d, New Object() {sender, r})
            End If
        Catch ex As Exception
        End Try

    End Sub
End Class
