Option Strict Off
Option Explicit On

'Saisie du nom du sous-dossier, ou message en lecture seule
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class Dialog1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the subfolder name the user types; the tests show Form1 may instead fill it with a
    ''' message and make it read-only.
    ''' </summary>
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button

    Private Sub InitializeComponent()
        TextBox1 = New TextBox With {.Location = New Point(12, 12), .Size = New Size(360, 40), .Multiline = True}
        OK_Button = New Button With {.Text = "OK", .Location = New Point(216, 60)}
        Cancel_Button = New Button With {.Text = "Annuler", .Location = New Point(297, 60)}
        Controls.AddRange({TextBox1, OK_Button, Cancel_Button})
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        ClientSize = New Size(384, 95)
        Text = "Sous-dossier"
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' ShowDialog returns this result to the caller, so Form1 can tell OK from Annuler,
        ' including when Escape triggers CancelButton.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel is also what ShowDialog returns when the window is closed without either button.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
