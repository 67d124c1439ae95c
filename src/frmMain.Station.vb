Imports NorthernApex.CabineTRACK.AWC
Imports NorthernApex.CabineTRACK.CWS.Comm
Imports NorthernApex.Logger

Partial Public Class frmMain
    Inherits Form

#Region "Station"

    ''' <summary>
    ''' False while no reader control exists yet, so polling and the settings dialog can test it
    ''' before the reader is created.
    ''' </summary>
    Private ReadOnly Property IsConnected As Boolean
        Get
            Return _readerControl IsNot Nothing AndAlso _readerControl.IsConnected
        End Get
    End Property

    Private ReadOnly Property StationName As String
        Get
            ' Read from configuration on each access, so a station name changed in the settings
            ' dialog is used at once.
            Return App.Configuration.StationName
        End Get
    End Property

    Private ReadOnly Property StationSettings As Configuration
        Get
            Return App.Configuration
        End Get
    End Property

    Private Sub InitializeForm(form As frmMain)
        form.RestoreWindowState()
        ' The lambda captures this form, so the window state saved on close is the one restored
        ' here.
        AddHandler form.FormClosed, Sub() form.SaveWindowState()
    End Sub

    Private Sub InitializeUserIDDataSource()
        ' The list holds only the configured user name and is not rebuilt when the settings dialog
        ' changes it.
        Me.cmbUserID.DataSource = New String() {App.Configuration.Username}
    End Sub

    ''' <summary>
    ''' The status strip is the station's tray: its service status resets the connection settings
    ''' </summary>
    Private Sub InitializeSystemTrayEventHandlers()
        AddHandler Me.tsslCoreStatus.Click, AddressOf Me.OnResetClick
    End Sub

    Private Sub ReaderConnectionStatusChangeBase()
        DoLog(LogLevel.Info, "Reader {0}", If(IsConnected, "connected", "disconnected"))
    End Sub

    Private Sub OnExitClick(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

#End Region

#Region "Display"

    Private Sub UpdateRunModeDisplay()
        ' The title shows the mode's enum name, for example "Title - ReadTags".
        Me.Text = String.Format("{0} - {1}", My.Application.Info.Title, _runMode)
    End Sub

    ''' <summary>
    ''' No second write starts while one is running
    ''' </summary>
    Private Sub EnableButtons()
        ' This and the validator handler below both set the write button, so whichever runs last
        ' wins.
        Me.btnRecodeWrite.Enabled = Not _isRunning
    End Sub

    Private Sub mRecodeValidator_ControlValidated(ctrl As Control, isValid As Boolean)
        Me.btnRecodeWrite.Enabled = isValid
    End Sub

    Private Sub SetSmileyButton(btn As Button, happy As Boolean)
        btn.Text = If(happy, ":-)", ":-|")
    End Sub

    ''' <summary>
    ''' Flashes the button the given number of times
    ''' </summary>
    Private Sub BlinkSmileyButton(btn As Button, times As Integer)
        ' Each blink is two toggles, so the button ends as visible as it began. For example, 3
        ' blinks give 6 toggles and about 600 ms of blocking. With 0, as StartIdleMode passes, the
        ' loop does not run.
        For i = 1 To times * 2
            btn.Visible = Not btn.Visible
            btn.Refresh()
            Threading.Thread.Sleep(100)
        Next
    End Sub

#End Region

#Region "Tags"

    ''' <summary>
    ''' The key the core service knows a tag by
    ''' </summary>
    Private Function GetKey(tag As IAWCTag) As String
        ' The same ToString text AddTagsToList sends to LookupRFIDRecord.
        Return tag.ToString()
    End Function

    Private Function GetEPC(tag As IAWCTag) As String
        Return tag.EPC
    End Function

    Private Function GetIcon(tag As IAWCTag) As String
        ' The runtime type name, such as AWC96 or AWC128, so a row shows an image only if the
        ' image list has that key.
        Return tag.GetType().Name
    End Function

    Private Function GetDescriptor(record As CWSRFIDRecord) As String
        Return record.BeltDesc
    End Function

    Private Function GetDescriptor(tag As IAWCTag) As String
        Return String.Format("{0}  item {1}  process {2}  EC {3}", tag.TagId, tag.ItemNumber, tag.ProcessCode, tag.EcNumber)
    End Function

    Private Function DownloadRecord(client As CoreClientControl, key As String, ByRef record As CWSRFIDRecord, useCache As Boolean, since As Date) As Boolean
        ' The record is only meaningful when this returns True.
        Return client.LookupRFIDRecord(key, record, useCache, since)
    End Function

#End Region

#Region "Logging"

    Private Sub DisconnectLogger()
        Logging.Shutdown()
    End Sub

    Private Sub DoLogging(level As LogLevel)
        LoggerBase.SetLevel(level)
    End Sub

    Private Sub DoLog(level As LogLevel, format As String, ParamArray args() As Object)
        LoggerBase.Log(level, format, args)
    End Sub

#End Region

End Class
