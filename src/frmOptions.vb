Imports NorthernApex.RFID.ThingMagic

''' <summary>
''' Edits the station's settings; OK saves them, Cancel leaves them as they were
''' </summary>
Public Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The settings edited here
    ''' </summary>
    Private Shared ReadOnly Settings As String() = {"UseLogging", "Username", "ShiftStartTime", "ShiftEndTime", "ShiftClosure", "ReaderPort", "ReadPower", "ReadTagsUseLocalKey", "ReadTagsAllow", "ReadTagsAction", "ReadTagsEnabled"}

    Friend WithEvents tlpSettings As TableLayoutPanel
    ''' <summary>
    ''' Declared WithEvents so the Handles clause on OnOKClick binds to the button the constructor
    ''' assigns.
    ''' </summary>
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

    Public Sub New(reader As M5eControl, running As Boolean)
        Me.tlpSettings = New TableLayoutPanel() With {.Name = "tlpSettings", .Dock = DockStyle.Top, .ColumnCount = 2, .AutoSize = True}
        For Each key In Settings
            Me.tlpSettings.Controls.Add(New Label() With {.Text = key, .AutoSize = True})
            ' OnOKClick finds each box again by this "txt" & key name.
            Me.tlpSettings.Controls.Add(New TextBox() With {.Name = "txt" & key, .Text = App.Configuration(key), .Width = 250})
        Next
        ' OK has no DialogResult, so clicking it or pressing Enter keeps the dialog open until
        ' OnOKClick sets one.
        Me.btnOK = New Button() With {.Name = "btnOK", .Text = "OK", .Dock = DockStyle.Right}
        Me.btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Right}
        ' Docking runs from the last control added back to the first, so the table takes the top
        ' and both buttons dock right below it, OK left of Cancel.
        Me.Controls.AddRange(New Control() {Me.btnOK, Me.btnCancel, Me.tlpSettings})
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New Size(420, 340)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Options - reader " & If(reader.IsConnected, reader.PortName, "not connected") & If(running, " - run active", "")
    End Sub

    Private Sub OnOKClick(sender As Object, e As EventArgs) Handles btnOK.Click
        ' --- Each typed value is read through its Configuration property on an unsaved copy first;
        '     one that can't be read saves nothing and keeps the dialog open
        Dim typed As New Configuration()
        For Each key In Settings
            typed(key) = Me.tlpSettings.Controls("txt" & key).Text
            Try
                ' A key with no matching property on Configuration throws here too and is reported
                ' as an invalid value.
                CallByName(typed, key, CallType.Get)
            Catch
                MessageBox.Show(String.Format("{0}: ""{1}"" is not a valid value.", key, typed(key)), "Options", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
        Next
        ' Reached only when every key passed, so App.Configuration changes all at once or not at
        ' all.
        For Each key In Settings
            App.Configuration(key) = typed(key)
        Next
        App.Configuration.Write()
        ' Setting DialogResult closes the modal dialog, and ShowDialog returns OK.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
