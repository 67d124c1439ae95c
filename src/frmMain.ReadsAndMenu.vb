' Handles RFID tag reads and the menu for the main form. A poll timer switches the run mode back
' and forth between Idle and ReadTags: it starts a reader pass, and on the next tick it returns to
' Idle. ProcessTagReads takes the first tag of a read, looks up its record through the core
' client, lists it and publishes a feedback observation. It also moves the form into
' TagInitialization, where polling stops starting reads. The settings handler copies the
' configuration before showing the options dialog, then rebuilds the logger, credentials, shift
' and tag managers and the reader connection only for values that changed.
Imports NorthernApex
Imports NorthernApex.CabineTRACK.AWC
Imports NorthernApex.CabineTRACK.AWC.Talvonia
Imports NorthernApex.CabineTRACK.CWS.Comm
Imports NorthernApex.RFID.ThingMagic
Imports NorthernApex.RFID.ThingMagic.C1G2
Imports NorthernApex.RFID.EPCglobal.TDS
Imports NorthernApex.FTDI
Imports Westwind.Utilities

Partial Public Class frmMain
	Inherits Form

	Private Sub ProcessTagReads(ByVal tags As List(Of RFIDTag))
		' The status label is cleared and repainted at once, so old text is gone before the slower
		' record lookup runs.
		lblStatus.Text = Nothing
		lblStatus.Refresh()

		' A read of more than four tags is reported as an error, and a read of no tags leaves the
		' form as it is. Otherwise only the first tag is used.
		If (tags.Count > 4) Then
			lblStatus.Text = My.Resources.Strings.App_TooManyAntennasMessage
		ElseIf (tags.Count <> 0) Then
			_currentTag = tags(0)

			Dim objAWCTag As IAWCTag = TryCast(_currentTag.EPCData, IAWCTag)
			If Not (objAWCTag Is Nothing) Then
				StartRecodeRun()

				Dim record As CWSRFIDRecord = Nothing
				Dim oListViewItem As ListViewItem
				' DownloadRecord fills record by reference. When it fails, the status shows the
				' key so the operator can see which tag had no record.
				If (DownloadRecord(_coreClient, GetKey(objAWCTag), record, False, Date.MinValue)) Then
					lblStatus.Text = String.Format("DOWNLOADED: {0} - {1}", record.ItemNumber, GetDescriptor(record))
				Else
					lblStatus.Text = String.Format(My.Resources.Strings.App_NotInCWSMessage & ": {0}", GetKey(objAWCTag))
				End If

				lblRecodeScanTagTagID.Text = GetDescriptor(objAWCTag)

				' Inserting at index 0 keeps the newest read at the top. The row's Tag holds the
				' read time in UTC.
				oListViewItem = New ListViewItem(New String() {GetEPC(objAWCTag), "", ""})
				oListViewItem.ImageKey = GetIcon(objAWCTag)
				oListViewItem.Tag = Date.UtcNow
				lsvRecodeRecords.Items.Insert(0, oListViewItem)

				PublishTagObservation(objAWCTag, TagObservation.ObservationType.Feedback)

				' In TagInitialization the poll tick only enables btnRevertTag, so no new read
				' pass starts until the mode changes again.
				SetRunMode(RunModes.TagInitialization)
			Else
				_currentTag = Nothing
				lblStatus.Text = My.Resources.Strings.App_TagInitError
			End If
		End If
	End Sub

	Private Sub OnPollTick(sender As Object, e As EventArgs)
		' Ticks do nothing while the reader is disconnected.
		If IsConnected Then
			Select Case _runMode
				Case RunModes.Idle
					StartIdleMode()
				Case RunModes.TagInitialization
					btnRevertTag.Enabled = True
				Case RunModes.ReadTags
					RunReadTagsMode()
			End Select
		End If
	End Sub

	Private Sub OnResetCountClick(sender As Object, e As EventArgs)
		lvwInventory.Items.Clear()
		_distinctTagCount = 0
		lblReadTagCount.Text = _distinctTagCount.ToString()
	End Sub

	Private Sub StartIdleMode()
		' The mode is set to ReadTags before reading starts, so the next tick runs RunReadTagsMode
		' instead of starting a second read.
		If (_runMode = RunModes.Idle) Then
			SetRunMode(RunModes.ReadTags)

			BlinkSmileyButton(btnInitTag, 0)
			SetSmileyButton(btnInitTag, True)

			_readerControl.StartReading(1)
		End If
	End Sub

	Private Sub RunReadTagsMode()
		If (_runMode = RunModes.ReadTags) Then
			SetSmileyButton(btnInitTag, False)

			Dim readerReady As Boolean = _readerControl.IsReadComplete(1)

			' Going back to Idle lets the following tick start a new pass, so each read takes two
			' ticks.
			SetRunMode(RunModes.Idle)
		End If
	End Sub

	Private Sub OnColorUpdateTick(sender As Object, e As EventArgs)
		UpdateTagAges()
	End Sub

	Private Sub OnMenuButtonClick(sender As Object, e As EventArgs)
		' The menu is anchored at the button's top-left corner and opens upward.
		Me.cmsMenu.Show(Me.btnMenu.PointToScreen(New Point(0, 0)), ToolStripDropDownDirection.AboveRight)
	End Sub

	Private Sub OnSettingsClick(sender As Object, e As EventArgs)
		If (VerifyPassword(App.Configuration.AdminPassword)) Then
			Using dlg As New frmOptions(_readerControl, (_runMode <> RunModes.Idle))
				' Settings are copied before the dialog, so each one that changed triggers only
				' its own reconfiguration afterwards.
				Dim rfidUsesLocalKey As Byte = App.Configuration.ReadTagsUseLocalKey
				Dim rfidAllow As Byte = App.Configuration.ReadTagsAllow
				Dim rfidAction As Byte = App.Configuration.ReadTagsAction
				Dim readEnabled As Byte = App.Configuration.ReadTagsEnabled
				Dim tzExpire As TimeSpan = App.Configuration.ShiftClosure
				Dim tzRefresh As TimeSpan = App.Configuration.ShiftStartTime
				Dim tzRollover As TimeSpan = App.Configuration.ShiftEndTime
				Dim UseLogging As Boolean = App.Configuration.UseLogging
				Dim Username As String = App.Configuration.Username

				Dim res As DialogResult = dlg.ShowDialog()
				If (UseLogging <> App.Configuration.UseLogging) Then
					DisconnectLogger()
					If (App.Configuration.UseLogging) Then
						DoLogging(Logger.ApplyLevel(Logger.LogLevel.Normal))
					Else
						DoLogging(Logger.ApplyLevel(Logger.LogLevel.None))
					End If
					DoLog(Logger.LogLevel.Info, "Logging {0}", (If(App.Configuration.UseLogging, "Enabled", "Disabled")))
				End If

				If (App.Configuration.Username <> Username) Then
					_coreClient.SetCredentials(App.Configuration.Username, Globals.GetServicePassword())
				End If

				' A change to any shift time builds a new ShiftManager, subscribes to its change
				' event and builds a TagManager on it. A change to ReadTagsEnabled alone rebuilds
				' only the TagManager.
				If (App.Configuration.ShiftClosure <> tzExpire OrElse
					(App.Configuration.ShiftStartTime <> tzRefresh OrElse
					 App.Configuration.ShiftEndTime <> tzRollover)) Then
					_shiftManager = New ShiftManager(App.Configuration.ShiftClosure, App.Configuration.ShiftStartTime, App.Configuration.ShiftEndTime)
					AddHandler _shiftManager.OnShiftChange, AddressOf OnShiftChanged
					UpdateShiftStatus()

					_tagManager = New TagManager(_shiftManager)
				ElseIf (App.Configuration.ReadTagsEnabled <> readEnabled) Then
					_tagManager = New TagManager(_shiftManager)
				End If

				If (_readerControl.IsOpen) Then
					' An open reader is disconnected, with a 1000 timeout, when it is not
					' connected or its port differs from the setting. It is then reopened below.
					If (Not IsConnected OrElse _readerControl.PortName <> App.Configuration.ReaderPort) Then
						Dim closed As Boolean = _readerControl.Disconnect(1000)
					End If
				End If

				If (Not _readerControl.IsOpen) Then
					' Only the literal port name "FTDI" selects OpenFTDI; every other name opens a
					' serial port.
					If (String.Equals(App.Configuration.ReaderPort, "FTDI")) Then
						_readerControl.OpenFTDI(App.Configuration.ReaderPort)
					Else
						_readerControl.OpenSerial(App.Configuration.ReaderPort)
					End If
					_readerControl.Connect()
				End If
				' Read power is applied after every settings dialog, whether or not the reader
				' reconnected.
				_readerControl.ConfigureReadPower(App.Configuration.ReadPower)
			End Using
		End If
	End Sub

	Private Sub OnFormShown(sender As Object, e As EventArgs)
		InitializeForm(Me)
	End Sub

	Private Sub PublishTagObservation(ByVal tag As IAWCTag, ByVal obsType As TagObservation.ObservationType)
		Dim observation As TagObservation = New TagObservation()
		observation.Timestamp = Date.Now
		observation.ObsType = obsType
		' Reader and antenna are always reported as 1. The timestamp is local time, while the list
		' row stores UTC.
		observation.ReaderId = 1
		observation.Antenna = 1
		observation.SetTag(CType(tag, EPCEncoding))
		SendObservation(observation)
	End Sub

	Private Sub SendObservation(ByVal observation As TagObservation)
		' The station name is read from configuration at send time, so it reflects the current
		' setting.
		observation.StationName = App.Configuration.StationName
		_coreClient.SendTagObservation(observation)
	End Sub

	Private Sub UpdateShiftStatus()
		tsslCurrentShift.Text = String.Format("Shift {0} - {1}", _shiftManager.ShiftNumber.ToString(), _shiftManager.ShiftStart)
	End Sub

End Class
