' Tient lieu d'Excel (Microsoft.Office.Interop.Excel), qui ne tourne pas ici : seuls les membres
' qu'appelle Form1, sur de vrais classeurs .xlsx ouverts et enregistrés par ClosedXML.
Imports System.Drawing
Imports ClosedXML.Excel

<System.Runtime.InteropServices.ProgId("Excel.Application")>
Public Class Application
    Public ReadOnly Property Workbooks As New Workbooks
End Class

Public Class Workbooks
    Public Function Open(ByVal Filename As String) As Workbook
        Return New Workbook(Filename)
    End Function
End Class

Public Class Workbook
    Private ReadOnly classeur As XLWorkbook
    'Le dossier du classeur
    Public ReadOnly Property Path As String

    Public Sub New(ByVal fichier As String)
        classeur = New XLWorkbook(fichier)
        Path = IO.Path.GetDirectoryName(IO.Path.GetFullPath(fichier))
    End Sub
    Public Function Worksheets(ByVal Index As Integer) As Worksheet
        Return New Worksheet(classeur.Worksheet(Index))
    End Function
    Public Sub Save()
        classeur.Save()
    End Sub
End Class

Public Class Worksheet
    Private ReadOnly feuille As IXLWorksheet

    Public Sub New(ByVal f As IXLWorksheet)
        feuille = f
    End Sub
    Public ReadOnly Property Name As String
        Get
            Return feuille.Name
        End Get
    End Property
    'Toutes les cellules de la feuille, lues par Cells(ligne, colonne)
    Public ReadOnly Property Cells As Range
        Get
            ' Here Cells holds no cell, so Value, Font or Interior read on it without indexes fail
            ' in this stub, whereas in Excel they apply to every cell of the sheet.
            Return New Range(feuille, Nothing)
        End Get
    End Property
End Class

Public Class Range
    Private ReadOnly feuille As IXLWorksheet
    Private ReadOnly cellule As IXLCell

    Public Sub New(ByVal f As IXLWorksheet, ByVal c As IXLCell)
        feuille = f
        cellule = c
    End Sub
    Default Public ReadOnly Property Item(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
        Get
            Return New Range(feuille, feuille.Cell(RowIndex, ColumnIndex))
        End Get
    End Property
    Public ReadOnly Property Value As Object
        Get
            Return cellule.Value
        End Get
    End Property
    Public ReadOnly Property Font As Font
        Get
            Return New Font(cellule.Style.Font)
        End Get
    End Property
    Public ReadOnly Property Interior As Interior
        Get
            Return New Interior(cellule.Style.Fill)
        End Get
    End Property
End Class

Public Class Font
    Private ReadOnly police As IXLFont

    Public Sub New(ByVal p As IXLFont)
        police = p
    End Sub
    ''' <summary>
    ''' These Font properties are write-only in this stub, while Excel's can also be read.
    ''' </summary>
    Public WriteOnly Property Name As String
        Set(ByVal valeur As String)
            police.FontName = valeur
        End Set
    End Property
    '"Gras" : le gras, nommé dans la langue de l'interface
    Public WriteOnly Property FontStyle As String
        Set(ByVal valeur As String)
            ' Only the exact string "Gras" gives bold here and any other value clears it; Excel
            ' also accepts combined styles such as bold italic.
            police.Bold = (valeur = "Gras")
        End Set
    End Property
    Public WriteOnly Property Size As Double
        Set(ByVal valeur As Double)
            police.FontSize = valeur
        End Set
    End Property
    'Couleur OLE, comme la donne ColorTranslator.ToOle
    Public WriteOnly Property Color As Integer
        Set(ByVal valeur As Integer)
            police.FontColor = XLColor.FromColor(ColorTranslator.FromOle(valeur))
        End Set
    End Property
End Class

Public Class Interior
    Private ReadOnly fond As IXLFill

    Public Sub New(ByVal f As IXLFill)
        fond = f
    End Sub
    'Couleur OLE du fond de la cellule
    Public WriteOnly Property Color As Integer
        Set(ByVal valeur As Integer)
            fond.BackgroundColor = XLColor.FromColor(ColorTranslator.FromOle(valeur))
        End Set
    End Property
End Class
