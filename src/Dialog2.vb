Option Strict Off
Option Explicit On

'Compte rendu du chargement des fichiers : le message et la liste des erreurs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class Dialog2
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As Label
    ''' <summary>
    ''' One entry per loading error; the horizontal scrollbar keeps long lines readable.
    ''' </summary>
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents OK_Button As Button

    Private Sub InitializeComponent()
        Label1 = New Label With {.Location = New Point(12, 12), .AutoSize = True}
        ListBox1 = New ListBox With {.Location = New Point(12, 36), .Size = New Size(460, 160), .HorizontalScrollbar = True}
        OK_Button = New Button With {.Text = "OK", .Location = New Point(397, 205)}
        Controls.AddRange({Label1, ListBox1, OK_Button})
        AcceptButton = OK_Button
        ClientSize = New Size(484, 240)
        Text = "Chargement des fichiers"
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Only OK closes this report, so the caller's ShowDialog always gets OK from this button.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
