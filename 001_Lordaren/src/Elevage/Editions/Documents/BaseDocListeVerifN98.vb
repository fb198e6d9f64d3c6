' Base for the printed list of a herd's available N98 tag stock. Initialisation installs a
' ListeStockN98 report. Subclasses hand the herd to that report through
' InternalEtatBeginWriteData, which refuses a herd with no stock. Reset detaches the herd from the
' report.
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Objets.Belterex

Namespace Elevage.Editions.Documents
    Public MustInherit Class BaseDocListeVerifN98(Of TEntity As GallaTor.Objets.Core.BaseEntity)
        Inherits BaseEtatDocument(Of TEntity)

#Region " Constructeurs "

        Protected Sub New(ByVal nombreExemplaires As Integer)

            MyBase.New(nombreExemplaires)

        End Sub

#End Region ' Constructeurs

#Region " Propriétés "

        Public NotOverridable Overrides ReadOnly Property Description As String
            Get
                Return "Liste du stock de boucles N98 disponible"
            End Get
        End Property

#End Region ' Propriétés

#Region " Méthodes "

        Protected Overrides Sub OnInitializingEtat(e As InitializingEtatEventArgs)

            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' The report is assigned before the base call, so base initialisation already sees
            ' this report.
            e.Etat = New Etats.ListeStockN98()

            MyBase.OnInitializingEtat(e)

        End Sub

        ''' <summary>
        ''' Returns False when the herd's N98 stock is missing or empty, telling the caller there is
        ''' nothing to print.
        ''' </summary>
        Protected Shared Function InternalEtatBeginWriteData(chept As Cheptel, etat As BaseEtat) As Boolean

            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            If etat Is Nothing Then Throw New ArgumentNullException("etat")

            If chept.StockN98Disponible Is Nothing OrElse chept.StockN98Disponible.Count = 0 Then
                Return False
            Else
                ' The cast relies on etat being the ListeStockN98 installed at initialisation; any
                ' other report type throws InvalidCastException.
                CType(etat, Editions.Etats.ListeStockN98).Cheptel = chept
                Return True
            End If

        End Function

        Protected Overrides Sub OnEtatResetWrittenData(e As EtatWriteDataEventArgs(Of TEntity))

            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnEtatResetWrittenData(e)

            CType(e.Etat, Editions.Etats.ListeStockN98).Cheptel = Nothing

            e.Handled = True

        End Sub

#End Region ' Méthodes

    End Class
End Namespace
