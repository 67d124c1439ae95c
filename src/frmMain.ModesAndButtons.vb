Imports NorthernApex.RFID.ThingMagic.Core

Partial Public Class frmMain
    Inherits Form

#Region "Members"


    ''' <summary>
    ''' Different modes to run in
    ''' </summary>
    Protected Enum RunModes
        Idle = 0
        TagInitialization = 1
        ReadTags = 2
        RecodeScanTags = 3
        RecodeDecision = 4
        RecodeEnterMFRNumber = 5
        RecodeWriteTag = 6
        KillTags = 7
        ReadTagForKill = 8
        RewriteTags = 9
        ReadTagForRewrite = 10
        PendingRecode = 11
        Recoding = 12
        Reading = 13
        Paused = 14
    End Enum

    ''' <summary>
    ''' Outcome of a tag in the recode list, kept as the row's image index
    ''' </summary>
    Protected Enum WriteTagResult
        Pass = 0
        Fail = 1
        Saved = 2
        NotProcessed = 3
    End Enum



#End Region 'Members


#Region "Form Management"

    ''' <summary>
    ''' Sets the running flag and updates the form accordingly
    ''' </summary>
    Private Sub SetRunning(value As Boolean)
        _isRunning = value

        If _isRunning Then
            ' --- Remember which input had the focus
            Me.optConnection_DIRECT.Tag = If(Me.optConnection_DIRECT.Focused, "Focused", "")
            Me.optConnection_INDIRECT.Tag = If(Me.optConnection_INDIRECT.Focused, "Focused", "")
        Else
            ' --- Give the focus back
            If CStr(Me.optConnection_DIRECT.Tag) = "Focused" Then
                Me.optConnection_DIRECT.Focus()
            End If
            If CStr(Me.optConnection_INDIRECT.Tag) = "Focused" Then
                Me.optConnection_INDIRECT.Focus()
            End If
        End If

        Me.Cursor = If(_isRunning, Cursors.WaitCursor, Cursors.Default)
        Me.EnableButtons()
    End Sub ' SetRunning

#End Region 'Form Management

#Region "UI Methods"

    ''' <summary>
    ''' Shows the reader's connection state in the status label
    ''' </summary>
    Private Sub UpdateStatusLabel()
        Dim fld_txt = ""
        Dim allowConnect As Boolean = True

        ' Without a reader, allowConnect stays True, so the label is green with no connection
        ' text.
        If _readerControl IsNot Nothing Then
            allowConnect = IsConnected
            fld_txt = _readerControl.ConnectionString
        End If

        Me.tsslRG900Status.Text = "Connection: " & fld_txt

        Me.tsslRG900Status.BackColor = If(
            allowConnect,
            Color.LightGreen,
            Color.LightCoral)

        Me.tsslRG900Status.ForeColor = If(
            allowConnect,
            Color.Black,
            Color.White)
    End Sub

    Private Sub InitializeLayout()
    End Sub

    ''' <summary>
    ''' Stores the window location & state in a file
    ''' </summary>
    Protected Sub SaveWindowState()
        '' Store the form position somewhere
        If WindowState = FormWindowState.Normal Then
            App.Configuration.FormPosition = Me.Location
        Else
            ' When minimized or maximized, Location is not the normal position. RestoreBounds
            ' holds the normal position, so the form reopens there.
            App.Configuration.FormPosition = Me.RestoreBounds.Location
        End If

        App.Configuration.WindowState = Me.WindowState

        App.Configuration.Write()
    End Sub

    ''' <summary>
    ''' Restores the window location from the storage file
    ''' </summary>
    Protected Sub RestoreWindowState()
        Dim frmRect As Point = App.Configuration.FormPosition

        ' A saved position of (0,0) counts as empty and is treated as unset, so the default
        ' location stays.
        If Not frmRect.IsEmpty Then
            Me.Location = App.Configuration.FormPosition
        End If

    End Sub

    ''' <summary>
    ''' Prompts the user for admin password for break glass functionality
    ''' </summary>
    ''' <param name="pwd">Expected password for pass-through</param>
    ''' <returns>TRUE if the entered password matched, FALSE otherwise</returns>
    Private Function VerifyPassword(pwd As String) As Boolean
        Dim retVal = False


        Using myPwdForm As New frmEnterPassword
            If myPwdForm.ShowDialog() = DialogResult.OK Then
                ' Only surrounding spaces are ignored. Cancelling the dialog returns False without
                ' showing a message.
                If Trim(myPwdForm.Password) = pwd Then
                    retVal = True
                Else
                    '' Passwords did not match
                    Dim result = MessageBox.Show("The password you entered was incorrect." & Environment.NewLine & Environment.NewLine & "Retry?" _
                                       , "Access Denied", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
                    If result = DialogResult.Yes Then retVal = VerifyPassword(pwd)
                End If
            End If
        End Using

        Return retVal

    End Function

    ''' <summary>
    ''' Takes a text box and configures it's base look & feel as well as it's behavior
    ''' </summary>
    ''' <param name="txt"></param>
    Private Shared Sub ConfigureTextBox(txt As TextBox)
        With txt
            .SuspendLayout()
            ' Reading BackColor while editable captures the normal back color, which is then set
            ' explicitly so the read-only box keeps that color instead of turning grey.
            .ReadOnly = False
            Dim baseColor As Color = .BackColor
            .ReadOnly = True
            .BackColor = baseColor
            .ResumeLayout()
        End With
    End Sub

    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' --- Only switch modes while idle
        If _runMode = RunModes.Idle Then
            Dim btn = TryCast(sender, Button)
            Call UpdateButtonStates(btn)
        End If
    End Sub

    Private Sub OnResetClick(sender As Object, e As EventArgs)
        ApplyConnectionSettings()
    End Sub

    ''' <summary>
    ''' Highlights the selected mode button and shows the matching page
    ''' </summary>
    Private Sub UpdateButtonStates(btn As Button)
        Me.btnMenuRecodeTag.BackColor = SystemColors.Control
        Me.btnMenuKillTag.BackColor = SystemColors.Control
        Me.btnMenuInitTag.BackColor = SystemColors.Control
        Me.btnMenuReadTag.BackColor = SystemColors.Control
        Me.btnMenuRewrite.BackColor = SystemColors.Control

        If btn IsNot Nothing Then
            btn.BackColor = Color.LightSkyBlue

            ' Clicking the active button again does nothing, except btnMenuKillTag, which is always
            ' processed again and so asks for the password again.
            If _actionButton IsNot btn OrElse btn Is Me.btnMenuKillTag Then
                Select Case CStr(btn.Tag)
                    Case "Action1"
                        Me.tbcModes.SelectedIndex = 0

                    Case "Action2"
                        ' If the password fails, the previous button is highlighted again. If that
                        ' was this same mode, it falls back to btnMenuRecodeTag. The call below does not
                        ' ask again because its button is already the active one.
                        If Not VerifyPassword(App.Configuration.AdminPassword) Then
                            If CStr(_actionButton.Tag) = "Action2" Then
                                _actionButton = Me.btnMenuRecodeTag
                            End If
                            UpdateButtonStates(_actionButton)
                            Return
                        End If
                        Me.tbcModes.SelectedIndex = 1
                        MessageBox.Show("Proceed with caution.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, CType(0, MessageBoxOptions))

                    Case "Action3"
                        If _actionButton Is btn Then
                            Return
                        End If
                        Me.tbcModes.SelectedIndex = 2

                    Case "Action4"
                        Me.tbcModes.SelectedIndex = 3

                    Case "Action5"
                        If Not VerifyPassword(App.Configuration.AdminPassword) Then
                            If CStr(_actionButton.Tag) = "Action5" Then
                                _actionButton = Me.btnMenuRecodeTag
                            End If
                            UpdateButtonStates(_actionButton)
                            Return
                        End If
                        Me.tbcModes.SelectedIndex = 4
                End Select

                ' This is only reached when the tab actually switched. A failed password returns
                ' early and leaves the active button unchanged.
                _actionButton = btn
            End If
        End If
    End Sub


#End Region 'UI Methods

End Class
