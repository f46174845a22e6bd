' The form opens an Excel workbook and works on its first sheet, where row 2 holds headers and
' column A lists students from row 3 down. One path colours each student's competence cells from
' the counts of O and X marks, then saves the workbook. The other path reads a network root from
' B1 and each student's class folder, checks that a per-student file exists there, and copies it
' into the workbook's own folder, listing any errors in Dialog2. Ouvrir_classeur fills the shared
' fields (wsExcel, wbExcel, niveau, the column bounds, the destination folder) and enables Button2
' and Button3, so it has to run before either. The check boxes only set Sous_dossier, which the
' copy path reads.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.Drawing


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Folder that holds the opened workbook (wbExcel.Path). Loaded files are copied here.
    ''' </summary>
    Dim Dossier_fichiers_charges As String
    ''' <summary>
    ''' Path piece placed between the class folder and the file name. "\" puts the file directly in
    ''' the class folder; a chosen subfolder makes it "\name\". It goes back to "\" whenever
    ''' CheckBox16 and CheckBox18 are both unchecked.
    ''' </summary>
    Dim Sous_dossier As String = "\"
    Dim Reseau As String
    ''' <summary>
    ''' Column number of the "Dossier élève" header, found again at the start of each load.
    ''' </summary>
    Dim Dossier_reseau As Integer
    ''' <summary>
    ''' Class folder of each student, indexed in the same order as the list box items. It is
    ''' redimensioned on every load.
    ''' </summary>
    Dim liste_dossier As String()
    Dim wsExcel As Excel.Worksheet
    Dim wbExcel As Excel.Workbook
    ''' <summary>
    ''' Name of the first worksheet. It forms the middle part of every loaded file name.
    ''' </summary>
    Dim niveau As String
    ''' <summary>
    ''' Column of the "Dossier élève" header. The competence columns start just after it.
    ''' </summary>
    Dim debut_colonne As Integer
    ''' <summary>
    ''' First column after debut_colonne whose row-2 header is empty. Competence columns lie
    ''' strictly between debut_colonne and this column.
    ''' </summary>
    Dim fin_colonne As Integer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox15 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox16 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox17 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox18 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox19 As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

#Region "Validation_competence"
    Sub Validation_Compétences(ByRef ListBoxH As Object)

        Dim i, j As Integer
        Label12.Visible = True 'Affichage de la barre de progression
        ProgressBar1.Value = 0
        ProgressBar1.Step = 1
        ProgressBar1.Visible = True
        ' One step per student per competence cell. For example, debut_colonne 4 and fin_colonne 9
        ' give columns 5 to 8, so 4 steps per student.
        ProgressBar1.Maximum = ListBoxH.Items.Count * (fin_colonne - debut_colonne - 1)
        For i = 0 To ListBoxH.Items.Count - 1
            j = Rechercher_la_ligne(ListBoxH.Items.Item(i))
            For p = 1 To fin_colonne - debut_colonne - 1
                ' An empty cell has Len 0, so any value shorter than 3 characters is reset to the
                ' neutral look. The block below only handles values of 3 or more characters, so
                ' each cell takes one of the two length branches.
                If Len(wsExcel.Cells(j, debut_colonne + p).Value) < 3 Then  'Mise_en_forme initialisation'
                    Call Mise_en_forme_initialisation(wsExcel.Cells(j, debut_colonne + p))
                End If
                If Len(wsExcel.Cells(j, debut_colonne + p).Value) > 2 Then
                    ' If a value has no O and no X, both tests hold (0 >= 0). The red formatting
                    ' then wins because it is applied second.
                    If VALIDER(wsExcel.Cells(j, debut_colonne + p).Value) = True Then 'Mise_en_forme validation'
                        Call Mise_en_forme_validation(wsExcel.Cells(j, debut_colonne + p))
                    End If
                    If NONVALIDER(wsExcel.Cells(j, debut_colonne + p).Value) = True Then 'Mise_en_forme nonvalidation'
                        Call Mise_en_forme_nonvalidation(wsExcel.Cells(j, debut_colonne + p))
                    End If
                    ' Neither test holds when the counts are within a factor of two of each other.
                    ' For example "OOOXX" gives 3 O and 2 X: 3 < 4 and 2 < 6, so the cell turns
                    ' white.
                    If VALIDER(wsExcel.Cells(j, debut_colonne + p).Value) = False And NONVALIDER(wsExcel.Cells(j, debut_colonne + p).Value) = False Then 'Mise_en_forme initialisation'
                        Call Mise_en_forme_initialisation(wsExcel.Cells(j, debut_colonne + p))
                    End If
                End If
                ProgressBar1.PerformStep()
            Next
        Next
        'Affichage de la barre de progression
        Label12.Visible = False
        ProgressBar1.Visible = False
    End Sub
    Function Rechercher_la_ligne(ByVal nom As String) As Integer
        'Ligne de l'élève : son nom en colonne A, à partir de la ligne 3
        Dim ligne As Integer
        ligne = 3
        ' The name must appear in column A at or below row 3, because the loop has no other exit.
        ' Names taken from ListBox1 meet this, since Ouvrir_classeur reads them from the same
        ' column.
        While wsExcel.Cells(ligne, 1).Value <> nom
            ligne = ligne + 1
        End While
        Rechercher_la_ligne = ligne
    End Function
    'Fonction_validation_competence'
    Function VALIDER(ByVal Test As String) As Boolean
        ' Counts the O letters, then the X letters, ignoring case (vbTextCompare). A mark counts
        ' as validated when O appears at least twice as often as X.
        Dim j As Integer
        Dim i As Integer
        i = 0
        j = 0
        j = InStr(1, Test, "O", vbTextCompare)
        While j <> 0
            i = i + 1
            ' Each search starts one character past the last hit, so every occurrence is counted
            ' once.
            j = InStr(j + 1, Test, "O", vbTextCompare)
        End While
        Dim p As Integer
        j = 0
        p = 0
        j = InStr(1, Test, "X", vbTextCompare)
        While j <> 0
            p = p + 1
            j = InStr(j + 1, Test, "X", vbTextCompare)
        End While
        ' "OOX" gives i = 2 and p = 1, so 2 >= 2 and the result is True. "OX" gives 1 < 2, so the
        ' result is False.
        If i >= 2 * p Then
            VALIDER = True
        Else
            VALIDER = False
        End If
    End Function
    ''' <summary>
    ''' Mirror of VALIDER: True when X appears at least twice as often as O. "XXO" gives p = 2 and i
    ''' = 1, so the result is True.
    ''' </summary>
    Function NONVALIDER(ByVal Test As String) As Boolean
        Dim j As Integer
        Dim i As Integer
        i = 0
        j = 0
        j = InStr(1, Test, "O", vbTextCompare)
        While j <> 0
            i = i + 1
            j = InStr(j + 1, Test, "O", vbTextCompare)
        End While
        Dim p As Integer
        j = 0
        p = 0
        j = InStr(1, Test, "X", vbTextCompare)
        While j <> 0
            p = p + 1
            j = InStr(j + 1, Test, "X", vbTextCompare)
        End While
        If p >= 2 * i Then
            NONVALIDER = True
        Else
            NONVALIDER = False
        End If

    End Function

    ''' <summary>
    ''' Green background with white bold Calibri 11 text. ColorTranslator.ToOle turns the .NET
    ''' colour into the OLE colour value that Excel expects.
    ''' </summary>
    Sub Mise_en_forme_validation(ByRef cell_val As Excel.Range)
        With cell_val.Font
            .Name = "Calibri"
            .FontStyle = "Gras"
            .Size = 11
            .Color = ColorTranslator.ToOle(Color.White)
        End With
        With cell_val.Interior
            .Color = ColorTranslator.ToOle(Color.Green)
        End With
    End Sub
    ''' <summary>
    ''' Same font as the validation style, but with a red background.
    ''' </summary>
    Sub Mise_en_forme_nonvalidation(ByRef cell_nonval As Excel.Range)
        With cell_nonval.Font
            .Name = "Calibri"
            .FontStyle = "Gras"
            .Size = 11
            .Color = ColorTranslator.ToOle(Color.White)
        End With
        With cell_nonval.Interior
            .Color = ColorTranslator.ToOle(Color.Red)
        End With
    End Sub
    ''' <summary>
    ''' Neutral style: black bold text on white. It also clears any green or red left from an
    ''' earlier run.
    ''' </summary>
    Sub Mise_en_forme_initialisation(ByRef cell_init As Excel.Range)
        With cell_init.Font
            .Name = "Calibri"
            .FontStyle = "Gras"
            .Size = 11
            .Color = ColorTranslator.ToOle(Color.Black)
        End With
        With cell_init.Interior
            .Color = ColorTranslator.ToOle(Color.White)
        End With
    End Sub
#End Region
#Region "Chargement du dossier"
    Private Sub CheckBox15_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox15.CheckedChanged
        ' While CheckBox15 is checked, all three groups are visible, but a group whose option box
        ' (1, 2 or 3) is unchecked stays disabled. Unchecking CheckBox15 enables them all again
        ' and hides the groups whose option is unchecked.
        If CheckBox15.CheckState = Windows.Forms.CheckState.Checked Then
            'Si la checkbox est activé rendre visible les groupes complets de détermination nécesssaires à l'execution de la procédure
            GroupBox1.Visible = True
            GroupBox2.Visible = True
            GroupBox3.Visible = True
            If CheckBox1.CheckState = Windows.Forms.CheckState.Unchecked Then
                GroupBox1.Enabled = False
            End If
            If CheckBox2.CheckState = Windows.Forms.CheckState.Unchecked Then
                GroupBox2.Enabled = False
            End If
            If CheckBox3.CheckState = Windows.Forms.CheckState.Unchecked Then
                GroupBox3.Enabled = False
            End If
        Else
            GroupBox1.Enabled = True
            GroupBox2.Enabled = True
            GroupBox3.Enabled = True
            If CheckBox1.CheckState = Windows.Forms.CheckState.Unchecked Then
                GroupBox1.Visible = False
            End If
            If CheckBox2.CheckState = Windows.Forms.CheckState.Unchecked Then
                GroupBox2.Visible = False
            End If
            If CheckBox3.CheckState = Windows.Forms.CheckState.Unchecked Then
                GroupBox3.Visible = False
            End If
        End If

    End Sub

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        ' Only the exact text "plus" (case-sensitive) shows the four extra options.
        If TextBox4.Text = "plus" Then
            CheckBox16.Visible = True
            CheckBox17.Visible = True
            CheckBox18.Visible = True
            CheckBox19.Visible = True
        Else
            CheckBox16.Visible = False
            ' Unchecking raises the CheckedChanged handlers of CheckBox16 and CheckBox18, which
            ' reset Sous_dossier to "\" once both are unchecked.
            CheckBox16.CheckState = Windows.Forms.CheckState.Unchecked
            CheckBox17.Visible = False
            CheckBox17.CheckState = Windows.Forms.CheckState.Unchecked
            CheckBox18.Visible = False
            CheckBox18.CheckState = Windows.Forms.CheckState.Unchecked
            CheckBox19.Visible = False
            CheckBox19.CheckState = Windows.Forms.CheckState.Unchecked
        End If
    End Sub

    Private Sub CheckBox16_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox16.CheckedChanged
        'Si on coche la case, on fait apparaître le dialog1 pour la saisie du sous dossier
        If CheckBox16.CheckState = Windows.Forms.CheckState.Unchecked And CheckBox18.CheckState = Windows.Forms.CheckState.Unchecked Then Sous_dossier = "\"
        ' Hidden boxes are ignored, so the uncheck done by TextBox4 never opens the dialog.
        If CheckBox16.Visible = True And CheckBox16.CheckState = Windows.Forms.CheckState.Checked Then
            'Condition d'exceptions
            If CheckBox4.CheckState = Windows.Forms.CheckState.Checked Then
                Dialog1.TextBox1.Text = "On ne peut pas sélectionner un sous-dossier si l'option dans un dossier est choisie"
                Dialog1.TextBox1.ReadOnly = True
                Dialog1.ShowDialog()
                ' Unchecking here runs this handler again, which can reset Sous_dossier.
                Me.CheckBox16.CheckState = Windows.Forms.CheckState.Unchecked
            Else
                Dialog1.TextBox1.Text = ""
                Dialog1.TextBox1.ReadOnly = False
                ' Cancel leaves Sous_dossier as it was. Typing "abc" and pressing OK gives
                ' "\abc\".
                If Dialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then Sous_dossier = "\" & Dialog1.TextBox1.Text & "\"
            End If
        End If
    End Sub
    Private Function Lecture_dossier(ByVal wsExcel1 As Object) As Object
        Dim colonne As Integer
        colonne = 1
        Dim Fin_boucle As Boolean
        Fin_boucle = False
        While Fin_boucle = False
            ' Scans row 2 from column 1 rightwards for the exact header "Dossier élève" and
            ' returns its column number. The scan also stops at the first empty header, whose
            ' column is returned when row 2 lacks "Dossier élève".
            If wsExcel1.Cells(2, colonne).Value <> "Dossier élève" And Len(wsExcel1.Cells(2, colonne).Value) > 0 Then
                colonne = colonne + 1
            Else
                Fin_boucle = True
            End If
        End While

        ' The same column serves as the class-folder column for loading and as the left bound of
        ' the competence columns.
        Lecture_dossier = colonne
        Exit Function
    End Function
    ''' <summary>
    ''' Called again on each load, so a change to B1 between loads is picked up.
    ''' </summary>
    Private Function lecture_reseau(ByVal wsExcel1 As Object) As String
        'Le dossier réseau est écrit dans la cellule B1
        lecture_reseau = wsExcel1.Cells(1, 2).Value
    End Function


    Private Sub CheckBox18_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox18.CheckedChanged
        If CheckBox16.CheckState = Windows.Forms.CheckState.Unchecked And CheckBox18.CheckState = Windows.Forms.CheckState.Unchecked Then Sous_dossier = "\"
        ' Writes the same Sous_dossier as CheckBox16, so the last confirmed dialog of the two
        ' decides the subfolder. The conflicting option here is CheckBox11 rather than CheckBox4.
        If CheckBox18.Visible = True And CheckBox18.CheckState = Windows.Forms.CheckState.Checked Then
            'Condition d'exceptions
            If CheckBox11.CheckState = Windows.Forms.CheckState.Checked Then
                Dialog1.TextBox1.Text = "On ne peut pas sélectionner un sous-dossier si l'option dans un dossier est choisie"
                Dialog1.TextBox1.ReadOnly = True
                Dialog1.ShowDialog()

                Me.CheckBox18.CheckState = Windows.Forms.CheckState.Unchecked
            Else
                Dialog1.TextBox1.Text = ""
                Dialog1.TextBox1.ReadOnly = False
                If Dialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then Sous_dossier = "\" & Dialog1.TextBox1.Text & "\"

            End If
        End If
    End Sub
    Private Sub Chargement_des_fichiers(ByVal ListBoxI As Object)

        'Procédure mère
        Dim i, j As Integer
        Dim k As Integer
        Dim Fichier_test As String
        k = 0
        '- Procédure:  -'
        'a) Création dossier réseau' -> variable de sub et de function' -> variable global'
        'b) On remplie le dossier de compétence'
        Dialog2.ListBox1.Items.Clear()
        ' Network root and folder column are both read again on each run.
        Reseau = lecture_reseau(wsExcel) 'Lecture de l'endroit sur le réseau où les données seront envoyées Lecture_reseau retourne un valeure
        Dossier_reseau = Lecture_dossier(wsExcel) 'Lecture de la colonne où se trouvent définies les classes élèves Lecture_dossier retourne une valeur
        'Création d'une liste de toutes les classes élèves
        ReDim liste_dossier(0 To ListBoxI.Items.Count - 1)
        For i = 0 To ListBoxI.Items.Count - 1
            j = Rechercher_la_ligne(ListBoxI.Items.Item(i))
            ' The student's class folder comes from their row in the "Dossier élève" column.
            liste_dossier(i) = wsExcel.Cells(j, Dossier_reseau).Value
            Dim chemin As String = "\" & liste_dossier(i) & Sous_dossier
            '1) Il faut créer le dossier élève pour les élevés qui sont dans la liste listbox
            '2) Copier le fichier dans le dossier compétence' (si le fichier dans le dossier ou le sous-dossier existe bien)
            If Erreur_dossier(ListBoxI.Items.Item(i), Dialog2.ListBox1, Reseau, liste_dossier(i), Sous_dossier, k, ListBoxI.Items.Item(i) & "-" & niveau & "-" & TextBox3.Text, "") = False Then
                Fichier_test = Reseau & chemin & ListBoxI.Items.Item(i) & "-" & niveau & "-" & TextBox3.Text
                ' The source path matches the one Erreur_dossier checks: root\folder, then
                ' Sous_dossier, then the file name.
                FileCopy(Fichier_test, Dossier_fichiers_charges & "\" & ListBoxI.Items.Item(i) & "-" & niveau & "-" & TextBox3.Text)
            End If
            ' One step per student, which matches the Maximum that Button3 sets before calling
            ' this.
            ProgressBar1.PerformStep()
        Next
        ' The summary dialog opens in both cases. The list is cleared before and after so that
        ' each run shows only its own errors.
        If k <> 0 Then
            Dialog2.Label1.Text = "Voici les erreurs survenues durant la procédure : "
            Dialog2.ShowDialog()
        Else
            Dialog2.Label1.Text = "Aucune erreur n'est survenue durant cette procédure "
            Dialog2.ShowDialog()
        End If
        Dialog2.ListBox1.Items.Clear()

    End Sub
    Private Function Erreur_dossier(ByVal eleve As String, ByVal liste As Object, ByVal reseau As String, ByVal dossier As String, ByVal sous_dossier As String, ByRef k As Integer, ByVal fichier As String, ByVal complement As String) As Boolean
        'Le dossier de la classe ou le fichier de l'élève manque : une ligne d'erreur, suivie du complément
        Erreur_dossier = True
        If Not IO.Directory.Exists(reseau & "\" & dossier) Then
            liste.Items.Add("Élève " & eleve & " : dossier introuvable " & reseau & "\" & dossier & complement)
        ElseIf Not IO.File.Exists(reseau & "\" & dossier & sous_dossier & fichier) Then
            liste.Items.Add("Élève " & eleve & " : fichier introuvable " & reseau & "\" & dossier & sous_dossier & fichier & complement)
        Else
            Erreur_dossier = False
        End If
        If Erreur_dossier = True Then k = k + 1
    End Function

    Private Sub CheckBox19_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CheckBox17_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ProgressBar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

#End Region
#Region "Ouverture du classeur"
    Sub Ouvrir_classeur(ByVal chemin As String)
        'Première feuille du classeur : son nom est le niveau, ses élèves remplissent ListBox1
        wbExcel = CreateObject("Excel.Application").Workbooks.Open(chemin)
        wsExcel = wbExcel.Worksheets(1)
        niveau = wsExcel.Name
        Dossier_fichiers_charges = wbExcel.Path
        ' The end column is found by scanning row 2 from just after the "Dossier élève" column
        ' until the first empty header.
        debut_colonne = Lecture_dossier(wsExcel)
        fin_colonne = debut_colonne + 1
        While Len(wsExcel.Cells(2, fin_colonne).Value) > 0
            fin_colonne = fin_colonne + 1
        End While
        ListBox1.Items.Clear()
        Dim ligne As Integer
        ligne = 3
        ' Students are read down column A from row 3 and stop at the first empty cell. A gap in
        ' the column hides the names below it.
        While Len(wsExcel.Cells(ligne, 1).Value) > 0
            ListBox1.Items.Add(wsExcel.Cells(ligne, 1).Value)
            ligne = ligne + 1
        End While
        ' The action buttons are enabled only after a workbook is loaded, because both rely on the
        ' fields set above.
        Button2.Enabled = True
        Button3.Enabled = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Call Ouvrir_classeur(OpenFileDialog1.FileName)
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Les couleurs sont enregistrées dans le classeur
        Call Validation_Compétences(ListBox1)
        ' Saving writes the new cell formatting into the workbook file.
        wbExcel.Save()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Barre de progression préparée comme dans Validation_Compétences, un pas par élève
        ProgressBar1.Value = 0
        ProgressBar1.Step = 1
        ' One step per student, matching the single PerformStep per student in
        ' Chargement_des_fichiers.
        ProgressBar1.Maximum = ListBox1.Items.Count
        Label12.Visible = True
        ProgressBar1.Visible = True
        Call Chargement_des_fichiers(ListBox1)
        Label12.Visible = False
        ProgressBar1.Visible = False
    End Sub
#End Region

End Class
