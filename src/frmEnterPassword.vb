''' <summary>
''' Asks for the admin password
''' </summary>
Public Class frmEnterPassword
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtPassword As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

    ''' <summary>
    ''' Builds the dialog in code. Through AcceptButton and CancelButton, Enter and Escape close it,
    ''' and ShowDialog returns each button's DialogResult.
    ''' </summary>
    Public Sub New()
        ' PasswordChar hides the typed characters.
        Me.txtPassword = New TextBox() With {.Name = "txtPassword", .Location = New Point(12, 12), .Size = New Size(260, 20), .PasswordChar = "*"c}
        Me.btnOK = New Button() With {.Name = "btnOK", .Text = "OK", .Location = New Point(116, 44), .DialogResult = DialogResult.OK}
        Me.btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .Location = New Point(197, 44), .DialogResult = DialogResult.Cancel}
        Me.Controls.AddRange(New Control() {Me.txtPassword, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New Size(284, 79)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Password"
    End Sub

    Public ReadOnly Property Password As String
        Get
            ' Returns the text untrimmed, so callers trim it themselves, and must read it after
            ' ShowDialog and before disposing the form.
            Return Me.txtPassword.Text
        End Get
    End Property

End Class
