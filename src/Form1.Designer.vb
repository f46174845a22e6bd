Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1

    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog

    Private Sub InitializeComponent()
        Button1 = New Button With {.Text = "Ouvrir le classeur…", .Location = New Point(12, 12), .Width = 160}
        Button2 = New Button With {.Text = "Valider les compétences", .Location = New Point(180, 12), .Width = 160, .Enabled = False}
        Button3 = New Button With {.Text = "Charger les fichiers", .Location = New Point(348, 12), .Width = 160, .Enabled = False}
        OpenFileDialog1 = New OpenFileDialog With {.Filter = "Classeurs Excel|*.xlsx"}
        ListBox1 = New ListBox With {.Location = New Point(12, 45), .Size = New Size(200, 250)}
        CheckBox1 = New CheckBox With {.Text = "Groupe 1", .Location = New Point(225, 45)}
        CheckBox2 = New CheckBox With {.Text = "Groupe 2", .Location = New Point(225, 70)}
        CheckBox3 = New CheckBox With {.Text = "Groupe 3", .Location = New Point(225, 95)}
        CheckBox15 = New CheckBox With {.Text = "Afficher les groupes", .Location = New Point(225, 120), .Width = 150}
        Label1 = New Label With {.Text = "Options :", .Location = New Point(225, 153), .AutoSize = True}
        TextBox4 = New TextBox With {.Location = New Point(290, 150), .Width = 90}
        CheckBox16 = New CheckBox With {.Text = "Sous-dossier (groupe 1)", .Location = New Point(385, 45), .Width = 170, .Visible = False}
        CheckBox17 = New CheckBox With {.Text = "Option 1", .Location = New Point(385, 70), .Visible = False}
        CheckBox18 = New CheckBox With {.Text = "Sous-dossier (groupe 2)", .Location = New Point(385, 95), .Width = 170, .Visible = False}
        CheckBox19 = New CheckBox With {.Text = "Option 2", .Location = New Point(385, 120), .Visible = False}
        Label12 = New Label With {.Text = "Progression", .Location = New Point(225, 190), .AutoSize = True, .Visible = False}
        ProgressBar1 = New ProgressBar With {.Location = New Point(225, 210), .Width = 300, .Visible = False}
        GroupBox1 = New GroupBox With {.Text = "Groupe 1", .Location = New Point(12, 305), .Size = New Size(170, 85), .Visible = False}
        CheckBox4 = New CheckBox With {.Text = "Dans un dossier", .Location = New Point(10, 20), .Width = 150}
        TextBox1 = New TextBox With {.Location = New Point(10, 50), .Width = 150}
        GroupBox1.Controls.AddRange({CheckBox4, TextBox1})
        GroupBox2 = New GroupBox With {.Text = "Groupe 2", .Location = New Point(190, 305), .Size = New Size(170, 85), .Visible = False}
        CheckBox11 = New CheckBox With {.Text = "Dans un dossier", .Location = New Point(10, 20), .Width = 150}
        GroupBox2.Controls.Add(CheckBox11)
        GroupBox3 = New GroupBox With {.Text = "Groupe 3 : nom du fichier", .Location = New Point(368, 305), .Size = New Size(170, 85), .Visible = False}
        TextBox3 = New TextBox With {.Location = New Point(10, 30), .Width = 150}
        GroupBox3.Controls.Add(TextBox3)
        Controls.AddRange({Button1, Button2, Button3, ListBox1, CheckBox1, CheckBox2, CheckBox3, CheckBox15, Label1, TextBox4,
                           CheckBox16, CheckBox17, CheckBox18, CheckBox19, Label12, ProgressBar1, GroupBox1, GroupBox2, GroupBox3})
        ClientSize = New Size(565, 400)
        Text = "Validation des compétences"
    End Sub
End Class
