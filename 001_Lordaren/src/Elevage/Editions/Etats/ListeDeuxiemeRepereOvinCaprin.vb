' Prints a checklist of sheep and goat tags as columns of checkbox rows, each showing either the
' full formatted tag number or only the order number, depending on TypeListe.
' InternalCalculNombrePages fixes the column count and width that OnDocumentPrintPage reuses, so
' it must run before any page is drawn. _NbTraite is reset at document start and advanced as each
' tag is drawn, so every page resumes where the previous one stopped. Printing ends once every tag
' has been drawn, and the footer's herd label is built once from the first tag.
Imports System.Drawing
Imports System.Drawing.Printing
Imports GallaTor.Objets.Editions
Imports GallaTor.Extensions
Imports Lordaren.InterServices.Objets

Namespace Elevage.Editions.Etats
    Public Class ListeDeuxiemeRepereOvinCaprin
        Inherits BaseEtat

#Region "Propriétés"
        Private _Reperes As Objets.Belterex.BoucleOvinCaprinCollection
        Public ReadOnly Property Reperes As Objets.Belterex.BoucleOvinCaprinCollection
            Get
                Return _Reperes
            End Get
        End Property

        Private _TypeListe As TypeListeBoucleOvinCaprin
        Public ReadOnly Property TypeListe As TypeListeBoucleOvinCaprin
            Get
                Return _TypeListe
            End Get
        End Property

        ''' <summary>
        ''' These setters let a subclass built through the protected constructor supply its data,
        ''' since the public properties are read-only.
        ''' </summary>
        Protected Sub SetReperes(ByVal value As Objets.Belterex.BoucleOvinCaprinCollection)
            _Reperes = value
        End Sub
        Protected Sub SetTypeListe(ByVal value As TypeListeBoucleOvinCaprin)
            _TypeListe = value
        End Sub

#End Region

#Region "Variables internes"
        Const _HEntetePage As Single = 30
        Const _HLigne As Single = 27
        ''' <summary>
        ''' 37 rows of 27 give a grid height of 999, the value used for vertical centering and for
        ''' the column separators in OnDocumentPrintPage.
        ''' </summary>
        Const _MaxLigneParPage As Integer = 37
        ''' <summary>
        ''' These two fields are only assigned in InternalCalculNombrePages. Until it runs they are
        ''' zero, so no column would be drawn.
        ''' </summary>
        Private _MaxColonneParPage As Integer
        Private _LColonne As Single

        ''' <summary>
        ''' This is the index of the next tag to draw. It is shared across pages and is the only
        ''' thing linking one page to the next.
        ''' </summary>
        Private _NbTraite As Integer
        Private _TxtNumCheptel As String
#End Region

#Region "Constructeurs"
        ''' <summary>
        ''' Constructeur protégé utilisé pour l'héritage
        ''' </summary>
        ''' <param name="sNomDocument"></param>
        ''' <param name="bInitialeOrientationPaysage"></param>
        ''' <param name="hBasPage"></param>
        ''' <param name="oMarges"></param>
        ''' <param name="sImprimante"></param>
        ''' <param name="iNombreCopies"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal sNomDocument As String, ByVal bInitialeOrientationPaysage As Boolean, ByVal hBasPage As Single, ByVal oMarges As Margins, ByVal sImprimante As String, ByVal iNombreCopies As Integer)
            MyBase.New(sNomDocument, bInitialeOrientationPaysage, hBasPage, oMarges, sImprimante, iNombreCopies)
        End Sub
        Public Sub New(ByVal colReperes As Objets.Belterex.BoucleOvinCaprinCollection, ByVal imprimante As String, ByVal typeListe As TypeListeBoucleOvinCaprin)
            ' The report is portrait, with 40-unit margins on every side, one copy, and 20 passed
            ' as the bottom height.
            MyBase.New("Liste des 2eme repères à commander", False, 20, New Margins(40, 40, 40, 40), imprimante, 1)

            _Reperes = colReperes
            _TypeListe = typeListe
        End Sub

#End Region

#Region "Méthodes protegées"
        Protected Overrides Function CheckDataIsValid() As Boolean
            ' An empty or missing list stops printing here. This also protects the _Reperes(0)
            ' read in OnDocumentBeginPrint.
            If _Reperes Is Nothing OrElse _Reperes.Count = 0 Then
                PromptInfoNoElement()
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Both layouts are 700 wide: 5 × 140 or 10 × 70. Each page holds 37 rows per column, so
        ''' NumComplet fits 185 tags and NumOrdre fits 370. Example: 200 tags in NumComplet give
        ''' (200 + 184) \ 185 = 2 pages.
        ''' </summary>
        Protected Overrides Function InternalCalculNombrePages(ByVal e As EtatPrintPageEventArgs) As Integer
            Select Case TypeListe
                Case TypeListeBoucleOvinCaprin.NumComplet
                    _MaxColonneParPage = 5
                    _LColonne = 140

                Case TypeListeBoucleOvinCaprin.NumOrdre
                    _MaxColonneParPage = 10
                    _LColonne = 70

                ' An undefined or unknown list type throws rather than returning a page count, so
                ' printing cannot start without a valid TypeListe.
                Case TypeListeBoucleOvinCaprin.NonDefini
                    Throw New InvalidOperationException("Le type de liste Ovins/Caprins n'est pas défini.")

                Case Else
                    Throw New InvalidOperationException("Le type de liste Ovins/Caprins n'est pas reconnu.")
            End Select

            Return (_Reperes.Count + _MaxLigneParPage * _MaxColonneParPage - 1) \ (_MaxLigneParPage * _MaxColonneParPage)
        End Function

        Protected Overrides Sub OnDocumentBeginPrint(ByVal e As PrintEventArgs)
            ' Only the first tag's herd is read. The label it builds, the formatted herd number
            ' followed by the active indicator in brackets, is printed on every page.
            With _Reperes(0)
                _TxtNumCheptel = CType(.Cheptel, Tiers).FormattedNumeroTiers() & " [IM : " & .Cheptel.IndicatifOvinCaprinActif.NumIndicatif & "]"
            End With

            ' Resetting the cursor makes a second print of the same instance start again from the
            ' first tag.
            _NbTraite = 0
        End Sub
        Protected Overrides Sub OnDocumentQueryPageSettings(ByVal e As QueryPageSettingsEventArgs)
            'rien
        End Sub
        Protected Overrides Sub OnDocumentPrintPage(ByVal e As EtatPrintPageEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            'Titre
            Using f As New Font("Arial", 18, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline, GraphicsUnit.Point)
                ' The spaces after "2" leave room for the superscript drawn next.
                DrawString("Liste des 2    repères à commander (Cocher la case)", f, Brushes.Black, New RectangleF(0, 0, e.MarginBounds.Width, _HEntetePage), TxtAlignTopCenter)
            End Using
            Using f As New Font("Arial", 8, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point)
                ' This position is fixed. It does not follow the title font or the page width, so
                ' changing the title text means moving it by hand.
                DrawString("ème", f, Brushes.Black, 190, 0) 'Valeur en dur
            End Using

            'Calcul des paramètres
            Dim ymin As Single = (e.MarginBounds.Height - _HEntetePage - HauteurPiedPage - 999) / 2
            ' Both layouts are 700 wide. Example: a margin width of 760 gives xmin = 30.
            Dim xmin As Single = (e.MarginBounds.Width - _LColonne * _MaxColonneParPage) / 2

            'Affichage du tableau N° repères
            Dim iColonne As Integer = 1
            Dim x, y As Single
            Dim iLigne As Integer
            ' Columns are filled top to bottom, 37 tags each, before moving right. The loop stops
            ' at the column limit or when no tag remains.
            Do While iColonne <= _MaxColonneParPage And _Reperes.Count > _NbTraite
                iLigne = 1
                x = xmin + (iColonne - 1) * _LColonne
                y = ymin + _HEntetePage
                'Ligne verticale
                If iColonne > 1 Then DrawLine(Pens.Black, x, y, x, y + 999)

                'Colonne de n° de repère
                Do While iLigne <= _MaxLigneParPage And _Reperes.Count > _NbTraite
                    With _Reperes(_NbTraite)
                        ' The row's top is recomputed from the row index, so the column's x stays
                        ' fixed while y steps by 27.
                        y = ymin + _HEntetePage + (iLigne - 1) * _HLigne

                        'Case à cocher
                        DrawRectangle(Pens.Black, x + 10, y + _HLigne / 2 - 5, 10, 10)

                        'Attribution
                        Using f As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)
                            ' The same type check as in the page count is repeated here, so an
                            ' invalid type still throws if it changes between the two calls.
                            Select Case _TypeListe
                                Case TypeListeBoucleOvinCaprin.NumComplet
                                    DrawString(.NumRepereFormatted, f, Brushes.Black, New RectangleF(x + 25, y, _LColonne - 25, _HLigne), TxtAlignMiddleLeft)
                                Case TypeListeBoucleOvinCaprin.NumOrdre
                                    DrawString(.NumOrdre, f, Brushes.Black, New RectangleF(x + 25, y, _LColonne - 25, _HLigne), TxtAlignMiddleLeft)

                                Case TypeListeBoucleOvinCaprin.NonDefini
                                    Throw New InvalidOperationException("Le type de liste Ovins/Caprins n'est pas défini.")

                                Case Else
                                    Throw New InvalidOperationException("Le type de liste Ovins/Caprins n'est pas reconnu.")
                            End Select
                        End Using

                        iLigne += 1
                        ' Advancing the shared cursor is what makes the next page continue from
                        ' the following tag.
                        _NbTraite += 1
                    End With
                Loop

                iColonne += 1
            Loop

            'Pied de page
            Using f As New Font("Arial", 8, FontStyle.Italic, GraphicsUnit.Point), f2 As New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point)
                ' The footer holds three pieces sharing the same band: the print date on the left,
                ' the herd label in the center and the page counter on the right.
                DrawString(DatePrint.ToShortDateString, f, Brushes.Black, New RectangleF(0, e.MarginBounds.Height - HauteurPiedPage, e.MarginBounds.Width, HauteurPiedPage), TxtAlignBottomLeft)
                DrawString(_TxtNumCheptel, f2, Brushes.Black, New RectangleF(0, e.MarginBounds.Height - HauteurPiedPage, e.MarginBounds.Width, HauteurPiedPage), TxtAlignBottomCenter)
                DrawString("Page {0} sur {1}".ToFormatInvariant(CurrentPageNumber, TotalPages), f, Brushes.Black, New RectangleF(0, e.MarginBounds.Height - HauteurPiedPage, e.MarginBounds.Width, HauteurPiedPage), TxtAlignBottomRight)
            End Using

            ' Requests another page only while undrawn tags remain. Otherwise printing stops after
            ' this page.
            If _Reperes.Count > _NbTraite Then e.HasMorePages = True
        End Sub

        Protected Overrides Sub OnDocumentEndPrint(ByVal e As PrintEventArgs)
            'rien
        End Sub

#End Region

    End Class
End Namespace
