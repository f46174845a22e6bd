Option Strict Off
Option Explicit On

Imports ClosedXML.Excel
Imports WindowsApplication1
Imports Xunit

'Les travaux de Form1, lancés depuis la fenêtre affichée
Public Class Form1Tests

    <Fact>
    Sub Regle_de_notation()
        Dim f As New Form1
        ' "OOX" must count as validated and not as failed, while "XXO" below is the reverse.
        Assert.True(f.VALIDER("OOX") And Not f.NONVALIDER("OOX"))
        Assert.True(f.NONVALIDER("XXO") And Not f.VALIDER("XXO"))
        ' "OOOXX" is expected to be neither validated nor failed, which the colour test shows as a
        ' white cell.
        Assert.False(f.VALIDER("OOOXX") Or f.NONVALIDER("OOOXX"))
        ' Lowercase letters must be read like uppercase.
        Assert.True(f.VALIDER("oox"))
        ' A string with neither O nor X is expected to pass both checks at once.
        Assert.True(f.VALIDER("abc") And f.NONVALIDER("abc"))
    End Sub

    <Fact>
    Sub Groupes_affiches_par_CheckBox15()
        Using f As New Form1
            f.Show()
            ' CheckBox1 is checked first because the groups are only expected visible with it on.
            f.CheckBox1.Checked = True
            f.CheckBox15.Checked = True
            Assert.True(f.GroupBox1.Visible And f.GroupBox2.Visible And f.GroupBox3.Visible)
            ' With CheckBox15 on, GroupBox2 and GroupBox3 are shown but locked; unchecking it
            ' enables them and hides them again.
            Assert.True(f.GroupBox1.Enabled And Not f.GroupBox2.Enabled And Not f.GroupBox3.Enabled)
            f.CheckBox15.Checked = False
            Assert.True(f.GroupBox2.Enabled And f.GroupBox3.Enabled)
            Assert.True(f.GroupBox1.Visible And Not f.GroupBox2.Visible And Not f.GroupBox3.Visible)
        End Using
    End Sub

    <Fact>
    Sub Options_plus()
        Using f As New Form1
            f.Show()
            ' Only the exact lowercase "plus" shows CheckBox16 to CheckBox19.
            f.TextBox4.Text = "plus"
            Assert.True(f.CheckBox16.Visible And f.CheckBox17.Visible And f.CheckBox18.Visible And f.CheckBox19.Visible)
            f.CheckBox17.Checked = True
            f.TextBox4.Text = "Plus"
            ' Changing the text to "Plus" must hide these boxes and also clear any check, so the
            ' comparison is case-sensitive.
            Assert.False(f.CheckBox17.Visible Or f.CheckBox17.Checked Or f.CheckBox16.Visible)
        End Using
    End Sub

    <Fact>
    Sub Sous_dossier_saisi_dans_Dialog1()
        ' The default instance from My.Forms is watched, so Form1 must open this same instance for
        ' the handler to run.
        Dim d = Global.WindowsApplication1.My.MyProject.Forms.Dialog1
        Dim lu As String = Nothing, lecture_seule As Boolean
        ' ShowDialog blocks until the dialog closes, so the answer is given from VisibleChanged,
        ' inside that call, by filling the box and clicking OK.
        Dim reponse As EventHandler = Sub()
                                          ' VisibleChanged also fires when the dialog hides after
                                          ' OK; without this return the handler would answer
                                          ' again.
                                          If Not d.Visible Then Return
                                          lu = d.TextBox1.Text
                                          lecture_seule = d.TextBox1.ReadOnly
                                          d.TextBox1.Text = "Maths"
                                          d.OK_Button.PerformClick()
                                      End Sub
        AddHandler d.VisibleChanged, reponse
        Using f As New Form1
            f.Show()
            f.TextBox4.Text = "plus"
            f.CheckBox4.Checked = True
            f.CheckBox16.Checked = True
            ' With CheckBox4 checked, Form1 is expected to show a read-only message instead of
            ' asking, and to leave CheckBox16 unchecked.
            Assert.True(lecture_seule And lu.StartsWith("On ne peut pas") And Not f.CheckBox16.Checked)
            f.CheckBox4.Checked = False
            f.CheckBox16.Checked = True
            ' With CheckBox4 off, the box starts empty and editable, and CheckBox16 stays checked
            ' after OK.
            Assert.True(lu = "" And Not lecture_seule And f.CheckBox16.Checked)
            ' The typed "Maths" must be stored, through reflection on a private field, with a
            ' backslash on each side.
            Assert.Equal("\Maths\", GetType(Form1).GetField("Sous_dossier", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
        End Using
        RemoveHandler d.VisibleChanged, reponse
    End Sub

    'Classeur de test dans un dossier neuf : B1 le dossier réseau, en-têtes en ligne 2, puis un élève par ligne
    Private Function Classeur(ByVal reseau As String, ByVal ParamArray lignes As String()()) As String
        ' Each workbook gets its own new random folder, so files that Form1 copies next to it can
        ' be checked without interference from other tests.
        Dim chemin = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName, "classe.xlsx")
        Using wb As New XLWorkbook()
            Dim ws = wb.Worksheets.Add("5e")
            ws.Cell(1, 2).Value = reseau
            For i = 0 To lignes.Length - 1
                For c = 0 To lignes(i).Length - 1
                    ' Rows start at 2, so the headers sit in row 2 and the first pupil in row 3,
                    ' below the network folder in B1.
                    ws.Cell(i + 2, c + 1).Value = lignes(i)(c)
                Next
            Next
            wb.SaveAs(chemin)
        End Using
        Return chemin
    End Function

    <Fact>
    Sub Validation_des_competences()
        Dim chemin = Classeur("", {"Élève", "Dossier élève", "C1", "C2", "C3", "C4"},
                              {"Eleve1", "6A", "OOX", "XXO", "OOOXX", "OX"},
                              {"Eleve2", "6A", "", "OOX", "XXO", "OOX"},
                              {"Eleve3", "6B", "XXO", "OX", "OOX", ""})
        Using f As New Form1
            f.Show()
            f.Ouvrir_classeur(chemin)
            f.Button2.PerformClick()
            ' The progress bar must be hidden again once the marking ends.
            Assert.False(f.ProgressBar1.Visible)
        End Using
        Dim vert = Color.Green.ToArgb(), rouge = Color.Red.ToArgb(), blanc = Color.White.ToArgb()
        ' One row per pupil, one column per skill from C1 to C4: validated strings give green,
        ' failed ones red, and empty or undecided ones white.
        Dim attendu = {{vert, rouge, blanc, blanc}, {blanc, vert, rouge, vert}, {rouge, blanc, vert, blanc}}
        Using wb As New XLWorkbook(chemin)
            For j = 0 To 2
                For p = 0 To 3
                    ' Pupil j sits in row j+3 and skill p in column p+3, as C1 is the third
                    ' header.
                    Dim style = wb.Worksheet(1).Cell(j + 3, p + 3).Style
                    Assert.Equal(attendu(j, p), style.Fill.BackgroundColor.Color.ToArgb())
                    ' White text is expected on coloured cells and black text on white ones.
                    Assert.Equal(If(attendu(j, p) = blanc, Color.Black, Color.White).ToArgb(), style.Font.FontColor.Color.ToArgb())
                    ' Every marked cell, white ones included, must end in bold Calibri 11.
                    Assert.True(style.Font.Bold And style.Font.FontName = "Calibri" And style.Font.FontSize = 11)
                Next
            Next
        End Using
    End Sub

    <Fact>
    Sub Chargement_des_fichiers()
        Dim reseau = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        ' Only Eleve1 has a file in the 6A pupil folder, named pupil, sheet name and the suffix
        ' typed in TextBox3.
        IO.Directory.CreateDirectory(reseau & "/6A")
        IO.File.WriteAllText(reseau & "/6A/Eleve1-5e-bilan.xlsx", "bilan 1")
        ' Eleve2 lacks a file in 6A and the 6C folder does not exist, so exactly these two pupils
        ' should be reported.
        Dim chemin = Classeur(reseau, {"Élève", "Dossier élève", "C1"}, {"Eleve1", "6A", "OOX"}, {"Eleve2", "6A", "OOX"}, {"Eleve3", "6C", "OOX"})
        Dim d = Global.WindowsApplication1.My.MyProject.Forms.Dialog2
        Dim message As String = Nothing, erreurs As New List(Of String)
        Dim reponse As EventHandler = Sub()
                                          If Not d.Visible Then Return
                                          message = d.Label1.Text
                                          ' The errors are copied before OK closes the report,
                                          ' because the list is read after the form is gone.
                                          erreurs.AddRange(d.ListBox1.Items.Cast(Of String))
                                          d.OK_Button.PerformClick()
                                      End Sub
        AddHandler d.VisibleChanged, reponse
        Using f As New Form1
            f.Show()
            f.Ouvrir_classeur(chemin)
            f.TextBox3.Text = "bilan.xlsx"
            f.Button3.PerformClick()
            ' The loaded file is copied into the workbook's own folder with its content unchanged.
            Assert.Equal("bilan 1", IO.File.ReadAllText(IO.Path.GetDirectoryName(chemin) & "/Eleve1-5e-bilan.xlsx"))
            Assert.StartsWith("Voici les erreurs", message)
            Assert.Equal(2, erreurs.Count)
            ' Errors follow the order of the rows in the sheet.
            Assert.Contains("Eleve2", erreurs(0))
            Assert.Contains("Eleve3", erreurs(1))
            'Sans en-tête « Dossier élève » en ligne 2 : une erreur par élève, le chargement va à son terme
            erreurs.Clear()
            ' A new workbook in a new folder with "Classe" in place of the expected header, so no
            ' pupil folder can be found.
            chemin = Classeur(reseau, {"Élève", "Classe", "C1"}, {"Eleve1", "6A", "OOX"})
            f.Ouvrir_classeur(chemin)
            f.Button3.PerformClick()
            Assert.Equal(1, erreurs.Count)
            ' No file may be copied when the pupil folder column is missing.
            Assert.False(IO.File.Exists(IO.Path.GetDirectoryName(chemin) & "/Eleve1-5e-bilan.xlsx"))
        End Using
        ' The handler is removed because the default Dialog2 instance outlives this test.
        RemoveHandler d.VisibleChanged, reponse
    End Sub
End Class
