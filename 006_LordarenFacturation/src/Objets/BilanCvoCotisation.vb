#Region " Imports "

Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports SqlParameter = Microsoft.Data.SqlClient.SqlParameter

#End Region

Namespace Objets

    ''' <summary>
    ''' Informations comptables d'une cotisation transmises à l'ATM.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public NotInheritable Class BilanCvoCotisation
        Inherits BaseBilanCvoElementTransfertDetteAtm
        Implements ICopyable(Of BilanCvoCotisation)

#Region " Objets passifs "

        ''' <summary>
        ''' Builds the summary from an existing contribution rather than from a database row.
        ''' </summary>
        Public Sub New(ByVal cot As Cotisation)
            MyBase.New(cot)
        End Sub

        Private Sub New( _
                ByVal dRow As DataRow, _
                ByVal rowPosition As Integer _
                )
            MyBase.New(dRow, rowPosition)
        End Sub

#End Region

#Region " Objets sérialisés "

#Region " Sérialisation / Désérialisation "

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

        ''' <summary>
        ''' The check raises the error here, naming writer, before the base class uses it. This type
        ''' adds no data of its own to the stream.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub

#End Region

#Region " Réplicabilité de l'objet "

        Public Overloads Function Copy() As BilanCvoCotisation Implements ICopyable(Of BilanCvoCotisation).Copy
            ' CopyCore must return this same type, otherwise DirectCast throws
            ' InvalidCastException.
            Return DirectCast(CopyCore(), BilanCvoCotisation)
        End Function

#End Region

#Region " Propriétés publiques "

        ''' <summary>
        ''' Code de la cotisation.
        ''' </summary>
        ''' <value><see cref="System.Int32"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property CodeCotisation() As Integer
            Get
                Return CodeExterne
            End Get
        End Property

        ''' <summary>
        ''' Type de cotisation.
        ''' </summary>
        ''' <value>Objet <see cref="Cotisation"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property Cotisation() As Cotisation
            Get
                ' DirectCast passes Nothing through as Nothing, but it throws InvalidCastException
                ' if the element held is not a Cotisation. Every property below depends on this
                ' cast.
                Return DirectCast(ElementTransDette, Cotisation)
            End Get
        End Property

        ''' <summary>
        ''' Code du type de cotisation.
        ''' </summary>
        ''' <value><see cref="System.Int32"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property CodeTypeCotisation() As Integer
            Get
                If Cotisation IsNot Nothing Then
                    Return Cotisation.CodeTypeCotisation
                End If
                ' Returning Nothing from an Integer property yields 0, so a missing contribution
                ' reads as type code 0.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Indique si le document est associé à un produit réglementé.
        ''' </summary>
        ''' <value><see cref="System.Boolean"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property HasTitre() As Boolean
            Get
                ' Returns False when either the contribution or its invoice is missing, the same
                ' result as an invoice that has no regulated product.
                Return (Cotisation IsNot Nothing) AndAlso _
                        (Cotisation.Facture IsNot Nothing) AndAlso Cotisation.Facture.HasTitre
            End Get
        End Property

        ''' <summary>
        ''' Numéro du tiers complet (+ code type).
        ''' </summary>
        ''' <value><see cref="System.String"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property NumeroTiersComplet() As String
            Get
                ' A missing third-party number gives String.Empty, as does a missing contribution,
                ' so callers cannot tell these two cases apart.
                If (Cotisation IsNot Nothing) AndAlso (Cotisation.NumeroTiers IsNot Nothing) Then
                    Return Cotisation.NumeroTiers.ToString
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Destinataire principale de la facture.
        ''' </summary>
        ''' <value><see cref="System.String"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property FactureDestinataire1() As String
            Get
                ' When there is no contribution these string properties return String.Empty, not
                ' Nothing.
                If (Cotisation IsNot Nothing) Then
                    Return Cotisation.FactureDestinataire1
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Commune du destinataire de la facture.
        ''' </summary>
        ''' <value><see cref="System.String"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property FactureCommune() As String
            Get
                If (Cotisation IsNot Nothing) Then
                    Return Cotisation.FactureCommune
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Adresse complète du destinataire de la facture sur la base du canevas de sa représentation imprimée.
        ''' </summary>
        ''' <value><see cref="System.String"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property FactureAdresseCompleteFormatted() As String
            Get
                If (Cotisation IsNot Nothing) Then
                    Return Cotisation.FactureAdresseCompleteFormatted
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Libellé complet de la facture sur la base du canevas de sa représentation imprimée.
        ''' </summary>
        ''' <value><see cref="System.String"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleNumeroTitreComplet() As String
            Get
                ' The invoice can be missing even when the contribution exists, so both are tested
                ' before reading the label.
                If (Cotisation IsNot Nothing) AndAlso (Cotisation.Facture IsNot Nothing) Then
                    Return Cotisation.Facture.LibelleNumeroTitreComplet
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Libellé de la facture pour les intitulés de colonnes sur la base du canevas de sa représentation imprimée.
        ''' </summary>
        ''' <value><see cref="System.String"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleNumeroOrdreComplet() As String
            Get
                If (Cotisation IsNot Nothing) AndAlso (Cotisation.Facture IsNot Nothing) Then
                    Return Cotisation.Facture.LibelleNumeroOrdreComplet
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Montant hors taxes de la facture.
        ''' </summary>
        ''' <value><see cref="System.Decimal"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property TotalHT() As Decimal
            Get
                If Cotisation IsNot Nothing Then
                    Return Cotisation.TotalHT
                End If
                ' Nothing converts to 0D for a Decimal, so a missing contribution gives an amount
                ' of zero that cannot be told apart from a real zero. TotalTva and TotalTtc behave
                ' the same way.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Montant de la taxe de la facture.
        ''' </summary>
        ''' <value><see cref="System.Decimal"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property TotalTva() As Decimal
            Get
                If Cotisation IsNot Nothing Then
                    Return Cotisation.TotalTva
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Montant toutes taxes comprises de la facture.
        ''' </summary>
        ''' <value><see cref="System.Decimal"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property TotalTtc() As Decimal
            Get
                If Cotisation IsNot Nothing Then
                    Return Cotisation.TotalTtc
                End If
                Return Nothing
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Mise à jour des informations de la instance.
        ''' </summary>
        ''' <param name="cot">Cotisation.</param>
        ''' <remarks></remarks>
        Friend Overloads Sub IntegerModificationCotisation(ByVal cot As Cotisation)
            If (cot Is Nothing) Then Throw New ArgumentNullException("cot")

            ' The typed parameter limits the merge to a contribution parent.
            IntegrerModificationParent(cot)
        End Sub

        Private Shared Function ReadData( _
            ByVal cdCotisation As Integer _
            ) As DataRow
            ' The contribution code is sent as @CdComplCotisation, and the row comes from the
            ' contribution complement procedure.
            Return InterServicesDataWorker.NewInstance.GetDataRow( _
                    CommandType.StoredProcedure, _
                    "dbo.sp_get_V_FAC_BILAN_CVO_ComplementCotisation", _
                    New SqlParameter("@CdComplCotisation", cdCotisation))
        End Function

        ''' <summary>
        ''' Retourne la cotisation correspondant à l'identifiant spécifié.
        ''' </summary>
        ''' <param name="cdCotisation">Identifiant de la cotisation à rechercher.</param>
        ''' <returns>Objet <see cref="BilanCvoCotisation"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal cdCotisation As Integer) As BilanCvoCotisation
            ' Zero and negative codes return Nothing without a database call.
            If cdCotisation <= 0 Then Return Nothing

            Dim dRow As DataRow = ReadData(cdCotisation)
            If dRow Is Nothing Then Return Nothing

            ' A single-row read is always built with row position 1.
            Return New BilanCvoCotisation(dRow, 1)
        End Function

    End Class

End Namespace
