' Runs the main form's lifecycle. On load it clears the display, sets the log level, builds the
' shift and tag managers, connects to the core service, and starts the RFID reader with handlers
' for its connection, read, write, kill, recode and rewrite events. On closing, the operator must
' confirm if the run mode is not Idle. Once closed, the core client's options are switched off,
' its handlers are removed and both worker threads are stopped. Each activation while the reader
' is idle moves the shared run mode forward by one step: Idle to ReadTags, which resumes reading,
' or ReadTags to RecodeScanTags, which pauses it.
Imports NorthernApex.CabineTRACK.CWS.Comm
Imports NorthernApex.Logger
Imports NorthernApex.Threading
Imports NorthernApex.Windows.Forms
Imports NorthernApex.RFID.EPCglobal
Imports NorthernApex.RFID.ThingMagic
Imports NorthernApex.CabineTRACK.AWC
Imports NorthernApex.CabineTRACK.CWS.EPCProvider
Imports NorthernApex.Utility

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Run Mode"

    ''' <summary>
    ''' This is False until OnLoad has created the reader control, so activation does nothing before
    ''' then.
    ''' </summary>
    Private ReadOnly Property IsIdle As Boolean
        Get
            Return Not (_readerControl Is Nothing) AndAlso _readerControl.IsIdle
        End Get
    End Property

#End Region

#Region "Form Load"
    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)

        ' The version number fills the placeholder in the resource format string "VersionText".
        Me.tsslVersion.Text = String.Format(NorthernApex.CodeFramework.Application.Data("VersionText"), My.Application.Info.Version.ToString())

        Me.InitializeSystemTrayEventHandlers()

        NorthernApex.CodeFramework.Application.Initialize()

        'set logging level
        If App.Configuration.VerboseMode Then
            ' Verbose mode logs from Debug upward; otherwise only Fatal entries are kept.
            log.SetLevel(log.GetLevel(NorthernApex.Logger.LogLevel.Debug))
        Else
            log.SetLevel(log.GetLevel(NorthernApex.Logger.LogLevel.Fatal))
        End If

        log.Log(NorthernApex.Logger.LogLevel.Info, NorthernApex.CodeFramework.Application.Data("RecodeStationBuildNumber"), My.Application.Info.ProductName, My.Application.Info.Version.ToString())
        log.Log(NorthernApex.Logger.LogLevel.Info, NorthernApex.CodeFramework.Application.Data("VerboseModeStatus"), If(App.Configuration.VerboseMode, NorthernApex.CodeFramework.Application.Data("VerboseModeEnabled"), NorthernApex.CodeFramework.Application.Data("VerboseModeDisabled")))

        _validator = New NorthernApex.Windows.Forms.FormValidator()
        AddHandler _validator.ControlValidated, AddressOf mRecodeValidator_ControlValidated

        ' The handler is attached just above, so the result of validating the new manufacturing
        ' number is reported through mRecodeValidator_ControlValidated.
        _validator.Validate(Me.txtRecodeNewManufacturingNumber, Nothing, AddressOf ValidateManufacturingNumber, True)

        ' Blanks every status and tag label so no designer text shows before the reader, core and
        ' shift events fill them in.
        Me.tsslRG900Status.Text = Nothing
        Me.tsslCoreStatus.Text = Nothing
        Me.tsslCurrentShift.Text = Nothing
        Me.lblTagsRead.Text = Nothing
        Me.lblTagsSent.Text = Nothing
        Me.txtRecodeUPC.Text = Nothing
        Me.lblCurrentEPC.Text = Nothing
        Me.lblCurrentUPC.Text = Nothing
        Me.UltraLabel54.Text = Nothing
        Me.txtRecodeNewManufacturingNumber.Text = Nothing
        Me.lstTags.Items.Clear()
        Me.lblKillEPC.Text = Nothing
        Me.lblKillUPC.Text = Nothing
        Me.lblRecodeEPC.Text = Nothing
        Me.lblRecodeUPC.Text = Nothing

        InitializeUserIDDataSource()
        UpdateStatusLabel()
        UpdateStatusDisplay()

        'First let us create a default run mode
        Me._runMode = RunModes.Idle

        ' The shift manager must exist before the tag manager, because the tag manager factory
        ' takes it as its argument.
        _shiftManager = ShiftManagerFactory.GetInstance(App.Configuration.ShiftClosure, App.Configuration.ShiftStartTime, App.Configuration.ShiftEndTime)
        AddHandler _shiftManager.OnShiftChange, AddressOf Me.OnShiftChanged

        Me._tagManager = TagManagerFactory.GetInstance(Me._shiftManager)

        ' Runs only after the shift manager exists, since the shift status is read from it.
        UpdateShiftStatus()

        Me.tbcRecodeSteps.SelectedIndex = 0

        'connect to the core service
        Me._coreClient = CoreClientControlFactory.GetInstance(App.Configuration.ServiceAddress, Globals.GetStationId(), App.Configuration.ServiceTimeout)

        ' Handlers are attached before Start, so events raised once the client runs reach the
        ' form.
        AddHandler Me._coreClient.ConnectionStatusChanged, AddressOf Me.OnConnectionStatusChanged
        AddHandler Me._coreClient.TagObservationSent, AddressOf Me.OnTagObservationSent
        AddHandler Me._coreClient.TagObservationStored, AddressOf Me.OnTagObservationStored
        Me._coreClient.Start()
        ' These three options are set back to False in OnClosed.
        Me._coreClient.SetOptions(True, True, True)

        Me._readerControl = M5eControlFactory.GetInstance()
        AddHandler Me._readerControl.M5eConnectionStatusChanged, AddressOf Me.OnM5eConnectionChanged
        AddHandler Me._readerControl.M5eReaderInformationChange, AddressOf Me.OnReaderInformationChanged
        AddHandler Me._readerControl.M5eStatusChange, AddressOf Me.OnM5eStatusChanged
        AddHandler Me._readerControl.M5eRFIDProcessTimeout, AddressOf Me.HandleRfidProcessTimeout
        AddHandler Me._readerControl.M5eRFIDTagsRead, AddressOf Me.OnRFIDTagsRead
        AddHandler Me._readerControl.M5eTagWriteResponse, AddressOf Me.OnTagWriteResponse
        AddHandler Me._readerControl.M5eKillTagResponse, AddressOf Me.HandleKillTagResponse
        AddHandler Me._readerControl.OnRecodeResponse, AddressOf Me.HandleRecodeResponse
        AddHandler Me._readerControl.OnRewriteResponse, AddressOf Me.HandleRewriteResponse
        AddHandler Me._readerControl.M5eRFIDTagRead, AddressOf Me.HandleRfidTagRead

        ' The configured region goes to SetRegion only if IsUiEnabled finds it in
        ' CONFIG_ENABLED_REGIONS; otherwise the same value goes to SetDefaultRegion.
        If UIHelper.IsUiEnabled(App.Configuration.ReaderRegion, "CONFIG_ENABLED_REGIONS") Then
            Me._readerControl.SetRegion(App.Configuration.ReaderRegion)
        Else
            Me._readerControl.SetDefaultRegion(App.Configuration.ReaderRegion)
        End If

        ' The numeric antenna setting is cast to the Antennas enum. Both antennas and read power
        ' are set before Start.
        Me._readerControl.Antennas = CType(App.Configuration.Antennas, NorthernApex.RFID.ThingMagic.Antennas)
        Me._readerControl.ReadPower = App.Configuration.ReadPower
        Me._readerControl.Start()

        Me.UpdateButtonStates(Me.btnMenuRecodeTag)
    End Sub

    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)

        MyBase.OnClosing(e)

        ' A confirmation is needed only outside Idle. The wording names tag initialization for
        ' that mode and uses a general phrase for every other mode.
        If Me._runMode <> RunModes.Idle Then
            Dim strMessage = If(Me._runMode = RunModes.TagInitialization, NorthernApex.CodeFramework.Application.Data("RunModeTagInitialize"), NorthernApex.CodeFramework.Application.Data("RunModeGenerally"))

            Dim response = MessageBox.Show(String.Format(NorthernApex.CodeFramework.Application.Data("RunModeNotIdleCloseAnyway"), strMessage), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

            ' The menu button for the current mode is refreshed whatever the operator answers.
            Select Case Me._runMode
                Case RunModes.TagInitialization
                    Me.UpdateButtonStates(Me.btnMenuInitTag)
                Case RunModes.ReadTags
                    Me.UpdateButtonStates(Me.btnMenuReadTag)
                Case RunModes.RecodeScanTags
                    Me.UpdateButtonStates(Me.btnMenuRecodeTag)
                Case RunModes.KillTags
                    Me.UpdateButtonStates(Me.btnKillTag)
                Case RunModes.Idle
                    ' do nothing
            End Select

            ' Only a No answer cancels; Yes lets the form close with the run still active.
            e.Cancel = (response = System.Windows.Forms.DialogResult.No)
        End If

    End Sub

    Protected Overrides Sub OnClosed(e As System.EventArgs)
        MyBase.OnClosed(e)

        ' The core client exists only if OnLoad got far enough to create it.
        If Not (Me._coreClient Is Nothing) Then
            Me._coreClient.SetOptions(False, False, False)

            RemoveHandler Me._coreClient.TagObservationSent, AddressOf Me.OnTagObservationSent
            RemoveHandler Me._coreClient.TagObservationStored, AddressOf Me.OnTagObservationStored
            RemoveHandler Me._coreClient.ConnectionStatusChanged, AddressOf Me.OnConnectionStatusChanged
        End If

        ' The reader control and core client are both passed as ThreadManager instances, so their
        ' threads are stopped together after the handlers above are detached.
        ThreadManager.KillThreads(1000, New ThreadManager() {Me._readerControl, Me._coreClient})

        FormHelper.Close(Me)

    End Sub

#End Region

#Region "Tab Control"

    Private Sub OnTabSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs)
        ' Opening the Recode Tags tab clears the user, UPC and tank fields, so each recode starts
        ' from empty input.
        If e.TabPage Is Me.tbpRecodeTags Then
            Me.cmbUserID.Text = Nothing
            Me.txtRecodeUPC.Text = Nothing
            Me.cmbTankId.Text = Nothing
        End If
    End Sub

#End Region

#Region "Run Control"

    Private Sub OnFormActivated(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.IsIdle Then
            ' The tag list is cleared on every activation while the reader is idle, before the run
            ' mode advances.
            Me.lstTags.Items.Clear()
            Select Case Me._runMode
                Case RunModes.Idle
                    Me.StartIdleRun()
                Case RunModes.ReadTags
                    Me.StartRecodeRun()
            End Select
        End If
    End Sub

    Private Sub StartIdleRun()
        ' The guard means only a form still in Idle switches to ReadTags and resumes both hardware
        ' targets.
        If Me._runMode = RunModes.Idle Then
            Me.lblCurrentEPC.Text = Nothing
            Me.lblCurrentUPC.Text = Nothing
            Me.SetRunMode(RunModes.ReadTags)

            ' resume the reading of tags
            Me._readerControl.Resume(ThingMagicHardwareTarget.Both)
        End If
    End Sub

    Private Sub StartRecodeRun()
        ' Recoding is entered only from ReadTags, and scanning on both targets is paused so no new
        ' reads arrive during the recode.
        If Me._runMode = RunModes.ReadTags Then
            Me.SetRunMode(RunModes.RecodeScanTags)

            ' pause all tag scanning
            Dim returnValue As Boolean = Me._readerControl.Pause(ThingMagicHardwareTarget.Both)
        End If
    End Sub

#End Region

End Class
