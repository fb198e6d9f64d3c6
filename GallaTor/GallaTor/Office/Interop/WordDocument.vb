Imports System.Drawing
Imports Word = NetOffice.WordApi

Namespace GallaTor.Office.Interop

    ''' <summary>
    ''' A Word document driven by automation: fills the form fields and bookmarks of a template, its
    ''' tables (each one named by the bookmark that covers it, rows and columns from 1) and shapes,
    ''' writes paragraphs, saves and prints. Closed without saving when disposed.
    ''' </summary>
    Public NotInheritable Class WordDocument
        Implements IDisposable

        ''' <summary>
        ''' Forwards each call to one Word document, held for the object's lifetime. A named table
        ''' is looked up again on every call through the bookmark that covers it, so a row added or
        ''' deleted by one call is seen by the next. Form fields, bookmarks and shapes are addressed
        ''' by name or index, as Word addresses them. Dispose closes the document without saving,
        ''' and does it only once.
        ''' </summary>
        Private ReadOnly _Document As Word.Document
        ''' <summary>
        ''' Set by Dispose so that a second Dispose does not close the document again.
        ''' </summary>
        Private _Closed As Boolean

        Friend Sub New(document As Word.Document)
            _Document = document
        End Sub

#Region "Champs, signets, formes"

        Public Sub FormFieldSetValue(nomChamp As String, valeur As String)
            _Document.FormFields(nomChamp).Result = valeur
        End Sub

        Public Sub BookmarkSetTexte(nomSignet As String, texte As String)
            _Document.Bookmarks(nomSignet).Range.Text = texte
        End Sub

        ''' <summary>Shows or hides a shape (index from 1).</summary>
        Public Sub ShapeSetVisible(index As Integer, visible As Boolean)
            _Document.Shapes(index).Visible = visible
        End Sub

        Public Sub ShapeScaleHeight(index As Integer, facteur As Single)
            _Document.Shapes(index).ScaleHeight(facteur)
        End Sub

#End Region

#Region "Tableaux"

        Private Function Tableau(nomTableau As String) As Word.Table
            ' Returns the first table in the bookmark's range. The table is looked up on each call
            ' and never kept.
            Return _Document.Bookmarks(nomTableau).Range.Tables(1)
        End Function

        Public Function TableauNombreLignes(nomTableau As String) As Integer
            Return Tableau(nomTableau).Rows.Count
        End Function

        Public Sub TableauSetValeurCellule(nomTableau As String, ligne As Integer, colonne As Integer, valeur As String)
            Tableau(nomTableau).Cell(ligne, colonne).Range.Text = valeur
        End Sub

        Public Sub TableauCopieCellule(nomTableau As String, ligneSource As Integer, colonneSource As Integer, ligneCible As Integer, colonneCible As Integer)
            Dim t As Word.Table = Tableau(nomTableau)
            t.Cell(ligneCible, colonneCible).Range.Text = t.Cell(ligneSource, colonneSource).Range.Text
        End Sub

        ''' <summary>Adds nombre empty rows just below the given row.</summary>
        Public Sub TableauAjouterLignesDessous(nomTableau As String, ligne As Integer, nombre As Integer)
            Dim t As Word.Table = Tableau(nomTableau)
            For i As Integer = 1 To nombre
                ' Rows.Add(row) inserts before the given row, so inserting before row ligne + 1
                ' puts the new row just under ligne. Rows.Add() with no argument appends at the
                ' end, for when ligne is the last row. Rows.Count is read again on each pass: with
                ' ligne 2 in a 3-row table, each pass inserts before row 3, so the new rows stack
                ' under row 2.
                If ligne < t.Rows.Count Then
                    t.Rows.Add(t.Rows(ligne + 1))
                Else
                    t.Rows.Add()
                End If
            Next
        End Sub

        Public Sub TableauSupprimeLigne(nomTableau As String, ligne As Integer)
            Tableau(nomTableau).Rows(ligne).Delete()
        End Sub

        Public Sub TableauEffaceContenuLigne(nomTableau As String, ligne As Integer)
            Dim t As Word.Table = Tableau(nomTableau)
            ' A row number past the end is skipped without error. ClearCells empties the cells but
            ' keeps the row.
            If ligne <= t.Rows.Count Then t.Rows(ligne).ClearCells()
        End Sub

        Public Sub TableauEffaceContenuColonne(nomTableau As String, colonne As Integer)
            Dim t As Word.Table = Tableau(nomTableau)
            For ligne As Integer = 1 To t.Rows.Count
                t.Cell(ligne, colonne).Range.Text = String.Empty
            Next
        End Sub

#End Region

#Region "Texte et mise en page"

        ''' <summary>Appends a paragraph in the given style, font, alignment and spacing (points).</summary>
        Public Sub WriteParagraph(texte As String, style As String, police As Font, alignement As TextAlign, espaceAvant As Single, espaceApres As Single)
            ' Paragraphs.Add appends an empty paragraph at the end of the document. Its text,
            ' style, alignment and spacing are then set on it.
            Dim p As Word.Paragraph = _Document.Paragraphs.Add()
            p.Range.Text = texte
            p.Style = style
            ' TextAlign values 0 to 3 are the values Word uses for left, center, right and
            ' justified alignment, so the value is passed as is.
            p.Alignment = alignement
            p.SpaceBefore = espaceAvant
            p.SpaceAfter = espaceApres
            ' With no font given, the style's font is kept. Otherwise the font's settings are
            ' written over it, with each flag as 1 or 0.
            If police IsNot Nothing Then
                p.Range.Font.Name = police.Name
                p.Range.Font.Size = police.SizeInPoints
                p.Range.Font.Bold = If(police.Bold, 1, 0)
                p.Range.Font.Italic = If(police.Italic, 1, 0)
                p.Range.Font.Underline = If(police.Underline, 1, 0)
            End If
        End Sub

        Public Property HeaderDistance As Single
            Get
                ' This property and the five margin properties below read and write the page setup
                ' directly, in points.
                Return _Document.PageSetup.HeaderDistance
            End Get
            Set(value As Single)
                _Document.PageSetup.HeaderDistance = value
            End Set
        End Property

        Public Property FooterDistance As Single
            Get
                Return _Document.PageSetup.FooterDistance
            End Get
            Set(value As Single)
                _Document.PageSetup.FooterDistance = value
            End Set
        End Property

        Public Property LeftMargin As Single
            Get
                Return _Document.PageSetup.LeftMargin
            End Get
            Set(value As Single)
                _Document.PageSetup.LeftMargin = value
            End Set
        End Property

        Public Property RightMargin As Single
            Get
                Return _Document.PageSetup.RightMargin
            End Get
            Set(value As Single)
                _Document.PageSetup.RightMargin = value
            End Set
        End Property

        Public Property TopMargin As Single
            Get
                Return _Document.PageSetup.TopMargin
            End Get
            Set(value As Single)
                _Document.PageSetup.TopMargin = value
            End Set
        End Property

        Public Property BottomMargin As Single
            Get
                Return _Document.PageSetup.BottomMargin
            End Get
            Set(value As Single)
                _Document.PageSetup.BottomMargin = value
            End Set
        End Property

#End Region

#Region "Document"

        ''' <summary>Makes this the active document.</summary>
        Public Sub [Select]()
            ' Activate makes this the document Word works on, so calls that act on the active
            ' document reach this one.
            _Document.Activate()
        End Sub

        Public Sub SaveAs(fileName As String)
            _Document.SaveAs(fileName)
        End Sub

        Public Sub PrintOut(nombreCopies As Integer)
            ' Prints on the printer set through WordApplication.ActivePrinter.
            _Document.PrintOut(copies:=nombreCopies)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _Closed Then Return
            ' False closes without saving, so any change not written by SaveAs is lost.
            _Document.Close(False)
            _Closed = True
        End Sub

#End Region

    End Class

End Namespace
