''' <summary>
''' Asks for the configuration access code.
''' </summary>
Public Class frmEnterPassword
    Inherits Form

    Friend WithEvents txtPassword As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

    Public Sub New()
        Dim _Prompt As New Label() With {.Text = "Access code:", .Location = New Point(12, 15), .AutoSize = True}
        txtPassword = New TextBox() With {.Name = "txtPassword", .UseSystemPasswordChar = True, .Location = New Point(110, 12), .Width = 180}
        ' With the form shown by ShowDialog, each button's DialogResult closes the form and
        ' becomes its result, so no click handlers are needed. AcceptButton and CancelButton below
        ' map Enter and Esc to these buttons.
        btnOK = New Button() With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(134, 48)}
        btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(215, 48)}
        Controls.AddRange(New Control() {_Prompt, txtPassword, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        ClientSize = New Size(304, 84)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        Text = "Configuration Entry"
    End Sub

    ''' <summary>
    ''' The text exactly as typed, untrimmed. This form never checks it, so comparing it with the
    ''' access code is left to the code that shows the dialog.
    ''' </summary>
    Public ReadOnly Property Password As String
        Get
            Return txtPassword.Text
        End Get
    End Property
End Class
