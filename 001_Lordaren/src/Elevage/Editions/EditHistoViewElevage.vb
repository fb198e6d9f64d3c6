' Presents each follow-up rank of an elevage historised edition as its own view entity. It also
' provides a collection that builds and loads these views, and a type that describes the object an
' edition is linked to. A view wraps one EditHistoElevage plus a rank: most of its properties read
' straight through EditHisto, and saving or deleting acts on that edition and its Suivis. The
' collection either expands editions that are already loaded into one view per suivi, or reads
' rows from stored procedures in the ede schema and turns each row into a view. Loads by tiers,
' organisme, or model and mode drop editions without a Modele and return the views newest first by
' DateHeureEdition.
Imports System.Runtime.Serialization
Imports GallaTor
Imports GallaTor.Extensions
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data
Imports Lordaren.Facturation.Objets
Imports Lordaren.Elevage.Data
Imports GallaTor.Objets.References
Imports Microsoft.Data.SqlClient

Namespace Elevage.Editions
#Region " EntityView "
    ''' <summary>
    ''' A view is identified by the edition Id plus a Byte rank, so one edition with three suivis
    ''' gives three views, with ranks 0, 1 and 2 when built by NewInstance(editHisto).
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class EditHistoViewElevage
        Inherits GallaTor.Objets.Editions.SqlServer.SqlServerBaseEditHistoView

#Region " Constructeurs "
        ''' <summary>
        ''' Builds a view in memory over an edition that is already loaded; rang selects the suivi,
        ''' and the collection factories pass either a suivi's own Rang or its position 0 to Count -
        ''' 1 in Suivis.
        ''' </summary>
        Public Sub New(ByVal editHisto As EditHistoElevage, ByVal rang As Byte)

            MyBase.New(CType(editHisto, GallaTor.Objets.Editions.SqlServer.SqlServerBaseEditHisto), rang)
        End Sub
        ''' <summary>
        ''' Row-based construction is reached only through Load, which passes the row returned by
        ''' ReadData with rowPosition 1.
        ''' </summary>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")> _
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub
        ''' <summary>
        ''' The view declares no fields of its own, so deserialization has nothing to restore beyond
        ''' what the base reads.
        ''' </summary>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")> _
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)
        End Sub
#End Region

#Region " ICivilIdentity "
#Region " Propriétés "
        ''' <summary>
        ''' The four identity properties below are read from the wrapped edition, so every rank of
        ''' one edition reports the same tiers.
        ''' </summary>
        Public Overrides ReadOnly Property DenominationTiers() As String
            Get
                Return Me.EditHisto.DenominationTiers
            End Get
        End Property
        Public Overrides ReadOnly Property DenominationCourteTiers() As String
            Get
                Return Me.EditHisto.DenominationCourteTiers
            End Get
        End Property
        Public Overrides ReadOnly Property CommuneTiers() As String
            Get
                Return Me.EditHisto.CommuneTiers
            End Get
        End Property
        ''' <summary>
        ''' Load_AttenteReponse filters views on the first two characters of this value, so for
        ''' those rows it has to be non-null or StartsWith raises NullReferenceException.
        ''' </summary>
        Public Overrides ReadOnly Property IdentifiantTiers() As String
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me.EditHisto.IdentifiantTiers
            End Get
        End Property
#End Region
#End Region

#Region " Serialization "
        <Security.SecurityCritical()> _
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Assert, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region " CreateView "
#End Region

#Region " ReloadData & UpdateDataWorker "
        ''' <summary>
        ''' Re-reads the row for this view's Id and Rang through the same stored procedure as Load;
        ''' ReadData can give Nothing when that pair no longer exists.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadData(MyBase.Id, Me.Rang)
            End Get
        End Property
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return EdeDataWorker.NewInstance
            End Get
        End Property
#End Region

#Region " InternalSaveEntityToDatabase "
        ''' <summary>
        ''' Saving a view saves the whole wrapped edition, including its other ranks; the result
        ''' goes to ProcessEntityWithUpdateResults as QueryResult(1) on success and QueryResult(-1)
        ''' when EditHisto.SaveToDatabase returns False.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean

            If Not Me.EditHisto.SaveToDatabase Then Return Me.ProcessEntityWithUpdateResults(New QueryResult(-1))

            Return Me.ProcessEntityWithUpdateResults(New QueryResult(1))
        End Function
#End Region

#Region " FillEntityFromDataRow "
        ''' <summary>
        ''' The row carries only the edition key IDEditHisto and the Rang; the edition itself is
        ''' reloaded in full through EditHistoElevage.Load and then bound to the rank by CreateView.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' CInt accepts whatever numeric type the column comes back as, but a DBNull value
            ' raises InvalidCastException.
            Dim targetEditHisto As EditHistoElevage = EditHistoElevage.Load(CInt(dRow.Item("IDEditHisto")))
            ' A missing edition stops initialisation with InvalidOperationException, so no view is
            ' left without its edition.
            If (targetEditHisto Is Nothing) Then Throw New _
                InvalidOperationException("L'initialisation de l'objet <EditHistoViewElevage> à partir de la base de données a échouée car il n'a pas été possible de charger correctement l'objet <EditHistoElevage> sous-jacent.")

            ' A Rang outside 0 to 255 makes CByte raise OverflowException before CreateView is
            ' reached.
            MyBase.CreateView(targetEditHisto, CByte(dRow.Item("Rang")))
        End Sub
#End Region

#Region " Delete "
        ''' <summary>
        ''' Supprime la vue d'édition historisée.
        ''' </summary>
        ''' <returns>True si la suppression a été effectuée avec succès, sinon False.</returns>
        ''' <remarks>NB: La suppression d'une vue d'édition historisée est en réalité la suppression du <c>Rang</c> associé
        ''' à l'édition historisée dans le domaine. Tous les rangs supérieurs au <c>Rang</c> courant sont DÉPLACÉS. Seul le
        ''' dernier rang d'une édition ne peut pas être supprimé.</remarks>
        Public Overrides Function Delete() As Boolean

            ' A view still in the Nouveau state reports success without touching the edition or
            ' the database.
            If Me.DataState = GallaTor.Objets.Core.DataState.Nouveau Then Return True
            'Rang est le dernier de la liste
            If Not (Me.EstDernierRang) Then
                ' Only the last rank may be removed; for any other rank the user gets a critical
                ' message and nothing is changed.
                GallaTor.UI.Core.UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, "La suppression de cette édition est impossible car elle n'est pas la dernière en date.")
                Return False
            End If

            'Sauvegarde du Rang à supprimer, car L'UpdateEntityFromDatabase a pour conséquence de replacer Me.Rang
            'à la dernière position de la collection Suivis de l'édition.
            Dim tmpRang As Byte = MyBase.Rang

            'si l'édition ne possède qu'un seul Rang, il faut supprimer l'édition, et non uniquement le Rang
            If Me.EditHisto.Suivis.Count = 1 And MyBase.Rang = 0 Then
                ' With a single suivi at rank 0 the whole edition is deleted; if that fails, False
                ' is returned and the base Delete is skipped.
                If Not Me.EditHisto.Delete Then Return False
            Else
                'Sinon on supprime le rang
                'Si l'objet lié est une facture alors il faut annuler les relances préalablement, sinon, il faut annuler les relances de la relance
                'qui va être supprimée.
                If Me.EditHisto.ExternalLink.TypeObjet = LinkedObject.Facture Then
                    ' Suivis(tmpRang - 1) is the element one position before the rank being
                    ' removed, e.g. removing rank 2 cancels relances on Suivis(1). A Facture link
                    ' uses the suivie variant and any other link type uses the plain one.
                    Me.EditHisto.Suivis(tmpRang - 1).AnnulerRelanceReponseEditionSuivie()
                Else
                    Me.EditHisto.Suivis(tmpRang - 1).AnnulerRelanceReponseEdition()
                End If
                ' The suivi is removed from the edition before the base Delete runs; a False
                ' result stops here and leaves the base entity in place.
                If Not Me.EditHisto.DeleteSuivi(tmpRang) Then Return False
            End If

            'Suppression du Rang
            Return MyBase.Delete
        End Function
#End Region

#Region " IBusinessEntity "
        ''' <summary>
        ''' Combines the edition Id with the rank, so views of the same edition differ only in the
        ''' text after "Rang:".
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return "{0} - Rang:{1}".ToFormatInvariant(Me.Id, Me.Rang.ToNumberString)
            End Get
        End Property
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return "Vue Edition historisée"
            End Get
        End Property
#End Region

#Region " Propriétés "
        ''' <summary>
        ''' The cast relies on the base holding an EditHistoElevage, which both the public
        ''' constructor and FillEntityFromDataRow supply.
        ''' </summary>
        Public ReadOnly Property EditHisto() As EditHistoElevage
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return CType(MyBase.InternalEditHisto, EditHistoElevage)
            End Get
        End Property
        Public ReadOnly Property Tiers() As Tiers
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me.EditHisto.Tiers
            End Get
        End Property
        Public ReadOnly Property Annee() As Annee
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me.EditHisto.Annee
            End Get
        End Property
        Public ReadOnly Property AnneeNotation4Chiffes() As String
            <System.Diagnostics.DebuggerStepThrough()> Get
                ' Goes through EditHisto.Annee, so an edition whose Annee is Nothing makes this
                ' property raise NullReferenceException.
                Return Me.EditHisto.Annee.Notation4Chiffres
            End Get
        End Property
        Public ReadOnly Property CodeOrganisme() As String
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me.EditHisto.CodeOrganisme
            End Get
        End Property
        Public ReadOnly Property Organisme() As Organisme
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me.EditHisto.Organisme
            End Get
        End Property
        Public ReadOnly Property LibelleOrganismeNomCourt() As String
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me.EditHisto.LibelleOrganismeNomCourt
            End Get
        End Property
        Public ReadOnly Property LibelleOrganismeNomLong() As String
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me.EditHisto.LibelleOrganismeNomLong
            End Get
        End Property
        ''' <summary>
        ''' Replaces the base property with the elevage link type by casting; a link of any other
        ''' type makes CType raise InvalidCastException.
        ''' </summary>
        Public Overloads ReadOnly Property ExternalLink() As EditLinkedObjectElevage
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return CType(MyBase.ExternalLink, EditLinkedObjectElevage)
            End Get
        End Property
        Public ReadOnly Property LinkedFacture() As Facture
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me.EditHisto.LinkedFacture
            End Get
        End Property
        Public ReadOnly Property LinkedCommande() As Commande
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me.EditHisto.LinkedCommande
            End Get
        End Property
        ''' <summary>
        ''' Views from Load_Tiers and Load_ModeleMode always have a Modele because those loads drop
        ''' editions without one; views from Load_ExtLink and Load_AttenteReponse are not filtered
        ''' this way.
        ''' </summary>
        Public ReadOnly Property Modele() As ElevageModeleEdition
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me.EditHisto.Modele
            End Get
        End Property
#End Region

#Region " Shared Factories "
        ''' <summary>
        ''' Single point of access to ede.sp_get_V_EDI_HISTO for an edition id and rank; both
        ''' ReloadDataRow and Load go through it, so they see the same columns.
        ''' </summary>
        Private Shared Function ReadData(ByVal idEditHisto As Integer, ByVal rang As Byte) As DataRow

            Return EdeDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "ede.sp_get_V_EDI_HISTO", New SqlParameter("@IdEditHisto", idEditHisto), _
                New SqlParameter("@Rang", rang))
        End Function
        ''' <summary>
        ''' Returns Nothing when no row exists for the pair, otherwise hands the row to the private
        ''' constructor with row position 1.
        ''' </summary>
        Public Shared Function Load(ByVal idEditHisto As Integer, ByVal rang As Byte) As EditHistoViewElevage
            Dim dRow As DataRow = ReadData(idEditHisto, rang)
            If (dRow Is Nothing) = False Then Return New EditHistoViewElevage(dRow, 1)
            Return Nothing
        End Function
#End Region
    End Class

    ''' <summary>
    ''' Holds views that may come from several editions; the factories either expand loaded editions
    ''' into views or fill the collection from rows returned by stored procedures.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class EditHistoViewElevageCollection
        Inherits GallaTor.Objets.Core.BaseUpdatableDataEntityCollection(Of EditHistoViewElevage)

#Region " Constructeurs "
        ''' <summary>
        ''' Construction goes through the NewInstance factories only.
        ''' </summary>
        Private Sub New()

            MyBase.New()
        End Sub

        ''' <summary>
        ''' Updates from the collection use the same EdeDataWorker type as each view's
        ''' UpdateDataWorker.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                Return EdeDataWorker.NewInstance()
            End Get
        End Property

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Serialization "
        <Security.SecurityCritical()> _
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Assert, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region " Factories "
#Region " New "
        Public Overloads Shared Function NewInstance() As EditHistoViewElevageCollection
            Return New EditHistoViewElevageCollection()
        End Function
        ''' <summary>
        ''' Load_Tiers and Load_ModeleMode pass a LINQ query ordered by DateHeureEdition here;
        ''' because LINQ queries are deferred, the sort only runs when InitializeCollection
        ''' enumerates the sequence.
        ''' </summary>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EditHistoViewElevage)) As EditHistoViewElevageCollection

            Dim col As EditHistoViewElevageCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function
        ''' <summary>
        ''' Expands every edition into one view per entry of its Suivis, taking the rank from each
        ''' suivi's Rang. For example, an edition with suivis of ranks 0 and 1 adds two views, and
        ''' an edition with an empty Suivis adds none.
        ''' </summary>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EditHistoElevage)) As EditHistoViewElevageCollection

            If (queryResult Is Nothing) Then Throw New ArgumentNullException("queryResult")

            Dim col As EditHistoViewElevageCollection = NewInstance()

            'Création des vues EditHistoViewElevage à partir des EditHisto
            For Each ed As EditHistoElevage In queryResult
                For Each s As EditHistoSuiviElevage In ed.Suivis
                    col.Add(New EditHistoViewElevage(ed, s.Rang))
                Next
            Next
            Return col
        End Function
        ''' <summary>
        ''' Here the rank is the suivi's position in Suivis rather than its own Rang, running from 0
        ''' to Count - 1; a position of 256 or more makes CByte raise OverflowException.
        ''' </summary>
        Public Overloads Shared Function NewInstance(ByVal editHisto As EditHistoElevage) As EditHistoViewElevageCollection

            If (editHisto Is Nothing) Then Throw New ArgumentNullException("editHisto")

            Dim col As EditHistoViewElevageCollection = NewInstance()
            For r As Integer = 0 To editHisto.Suivis.Count - 1
                col.Add(New EditHistoViewElevage(editHisto, CByte(r)))
            Next
            Return col
        End Function
#End Region

#Region " Load "
        ''' <summary>
        ''' Overloads without a handler pass Nothing as the progress handler.
        ''' </summary>
        Public Overloads Shared Function Load(ByVal ti As Tiers) As EditHistoViewElevageCollection

            Return Load_Tiers(ti, Nothing)
        End Function
        Public Overloads Shared Function Load(ByVal ti As Tiers, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoViewElevageCollection

            Return Load_Tiers(ti, handler)
        End Function
        ''' <summary>
        ''' Charge les vues d'éditions historisées associées au Tiers et à l'Organisme spécifiés.
        ''' </summary>
        ''' <param name="ti">Tiers.</param>
        ''' <param name="orga">Organisme.</param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1026:DefaultParametersShouldNotBeUsed")> _
        Public Overloads Shared Function Load(ByVal ti As Tiers, ByVal orga As Organisme) As EditHistoViewElevageCollection
            Return Load_Tiers(ti, orga, Nothing)
        End Function
        ''' <summary>
        ''' Charge les vues d'éditions historisées associées au Tiers et à l'Organisme spécifiés.
        ''' </summary>
        ''' <param name="ti">Tiers.</param>
        ''' <param name="orga">Organisme.</param>
        ''' <param name="handler">Gestionnaire d'événement permettant de suivre la progression des travaux
        ''' de chargement.</param>
        Public Overloads Shared Function Load(ByVal ti As Tiers, ByVal orga As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoViewElevageCollection
            Return Load_Tiers(ti, orga, handler)
        End Function
        ''' <summary>
        ''' A null link gives Nothing rather than an empty collection; Load_ExtLink also returns
        ''' Nothing for an Id of zero or less, or when the query gives no table.
        ''' </summary>
        Public Overloads Shared Function Load(ByVal extLink As EditLinkedObjectElevage) As EditHistoViewElevageCollection
            If (extLink Is Nothing) Then Return Nothing
            Return Load_ExtLink(extLink, Nothing)
        End Function
        Public Overloads Shared Function Load(ByVal extLink As EditLinkedObjectElevage, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoViewElevageCollection
            If (extLink Is Nothing) Then Return Nothing
            Return Load_ExtLink(extLink, handler)
        End Function
        ''' <summary>
        ''' Charge les vues d'Editions historisées jugées non traitées car non rapportées à un tiers.
        ''' </summary>
        ''' <param name="dtLimite">Antériorité maximale des editions.</param>
        ''' <param name="idEdition">Id Edition.</param>
        ''' <param name="an">Année de référence.</param>
        ''' <param name="dept">Cd Département.</param>
        Public Overloads Shared Function LoadAttenteReponse(ByVal dtLimite As Date, ByVal idEdition As Integer, _
             ByVal an As Annee, ByVal dept As Departement) As EditHistoViewElevageCollection
            ' an is required because its two-digit notation becomes the CdAnnee parameter; dept
            ' only narrows the result for two departments.
            If (an Is Nothing) Then Throw New NullReferenceException("an")
            Return Load_AttenteReponse(dtLimite, idEdition, an, dept, Nothing)
        End Function
        ''' <summary>
        ''' Charge les vues d'Editions historisées jugées non traitées car non rapportées à un tiers.
        ''' </summary>
        ''' <param name="dtLimite">Antériorité maximale des editions.</param>
        ''' <param name="idEdition">Id Edition.</param>
        ''' <param name="an">Année de référence.</param>
        ''' <param name="dept">Cd Département.</param>
        ''' <param name="handler">L'evénement.</param>
        Public Overloads Shared Function LoadAttenteReponse(ByVal dtLimite As Date, ByVal idEdition As Integer, _
             ByVal an As Annee, ByVal dept As Departement, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoViewElevageCollection
            If (an Is Nothing) Then Throw New NullReferenceException("an")
            Return Load_AttenteReponse(dtLimite, idEdition, an, dept, handler)
        End Function
        Public Overloads Shared Function Load(ByVal idModele As IdPublipostage, ByVal modeEdit As GallaTor.Objets.Editions.ModeEdition) As EditHistoViewElevageCollection
            Return Load_ModeleMode(idModele, modeEdit, Nothing)
        End Function

        Public Overloads Shared Function Load(ByVal idModele As IdPublipostage, ByVal modeEdit As GallaTor.Objets.Editions.ModeEdition, _
                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoViewElevageCollection
            Return Load_ModeleMode(idModele, modeEdit, handler)
        End Function
#End Region

#Region " Load_Tiers "
        ''' <summary>
        ''' Works in three passes. First the tiers' editions are loaded and those without a Modele
        ''' are dropped. Next each remaining edition becomes one view per suivi. Last, the views are
        ''' copied into a second collection ordered by DateHeureEdition, newest first. LINQ's Order
        ''' By is stable, so ranks of one edition that share a date keep their suivi order.
        ''' </summary>
        Private Overloads Shared Function Load_Tiers(ByVal ti As Tiers, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoViewElevageCollection

            If (ti Is Nothing) Then Throw New ArgumentNullException("ti")

            'Chargement des EditHisto rapportés au Tiers spécifié
            Dim queryResultEditHisto As IEnumerable(Of EditHistoElevage) = _
                From ed As EditHistoElevage In EditHistoElevageCollection.Load(ti, handler) _
                    Where Not ed.Modele Is Nothing

            ' Génération des vues avec modèles non null
            Dim histoView = NewInstance(queryResultEditHisto)

            'on ordonne par date de lancement décroissant l'Editions chargées
            Return NewInstance( _
                From v As EditHistoViewElevage In histoView _
                Order By v.DateHeureEdition Descending)

        End Function
        ''' <summary>
        ''' Same three passes as the tiers-only overload, with the organisme also passed to the
        ''' edition load.
        ''' </summary>
        Private Overloads Shared Function Load_Tiers(ByVal ti As Tiers, ByVal orga As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoViewElevageCollection

            'Chargement des EditHisto rapportés au Tiers et à l'Organisme spécifiés
            Dim queryResultEditHisto As IEnumerable(Of EditHistoElevage) = _
                From ed As EditHistoElevage In EditHistoElevageCollection.Load(ti, orga, handler) _
                    Where Not ed.Modele Is Nothing

            ' Génération des vues avec modèles non null
            Dim histoView = NewInstance(queryResultEditHisto)

            'on ordonne par date de lancement décroissant l'Editions chargées
            Return NewInstance( _
                From v As EditHistoViewElevage In histoView _
                Order By v.DateHeureEdition Descending)

        End Function
#End Region

#Region " LoadExtLink "
        ''' <summary>
        ''' Unlike the tiers and model loads, rows come straight from
        ''' ede.sp_getcol_V_EDI_HISTO_ExtLink and are filled into the collection without the Modele
        ''' filter and without a sort here.
        ''' </summary>
        Private Shared Function Load_ExtLink(ByVal extLink As EditLinkedObjectElevage, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoViewElevageCollection
            ' Ids of zero or less give Nothing without any query being sent.
            If (extLink.Id <= 0) Then Return Nothing

            Dim workerDataBase = EdeDataWorker.NewInstance
            Dim col As EditHistoViewElevageCollection = NewInstance()
            ConnectDataProcessingEvents(col, workerDataBase, handler)
            Dim table As DataTable = workerDataBase.GetDataTable(handler, _
             CommandType.StoredProcedure, "ede.sp_getcol_V_EDI_HISTO_ExtLink", _
             New SqlParameter("@ExtLinkID", extLink.Id), New SqlParameter("@ExtLinkType", extLink.TypeObjet))
            ' When no table comes back, the result is Nothing rather than an empty collection, and
            ' callers have to handle that.
            If (table Is Nothing) Then
                col = Nothing
            Else
                col.Fill(True, False, table)
            End If
            DisconnectDataProcessingEvents(col, workerDataBase, handler)
            Return col
        End Function
#End Region

#Region " Méthodes Privées "
        ''' <summary>
        ''' Asks ede.sp_cherche_edit_non_reponse for pairs of edition id and rank, using the limit
        ''' date, the edition id and the year code. Each edition is then loaded, the view for the
        ''' row's rank is built, and the view is kept or dropped according to the department.
        ''' </summary>
        Private Shared Function Load_AttenteReponse(ByVal dtLimite As Date, ByVal idEdition As Integer, _
            ByVal an As Annee, ByVal dept As Departement, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoViewElevageCollection

            'Construction des paramètres SQL
            Dim sqlPdtLimite As New SqlParameter("DtLimite", SqlDbType.DateTime)
            Dim sqlPidEdit As New SqlParameter("idEdit", SqlDbType.Int)
            ' CdAnnee is a Char(2) parameter, matching the two-character Annee.Notation2Chiffres.
            Dim sqlPanCd As New SqlParameter("CdAnnee", SqlDbType.Char, 2)
            sqlPdtLimite.Value = dtLimite
            sqlPidEdit.Value = idEdition
            sqlPanCd.Value = an.Notation2Chiffres

            ' Construction de la table temporaire
            Dim workerDataBase = EdeDataWorker.NewInstance
            Dim col = NewInstance()
            ConnectDataProcessingEvents(col, workerDataBase, handler)
            ' The handler is connected before the query and disconnected only after the loop, so
            ' it stays attached while the views are added.
            Dim table As DataTable = workerDataBase.GetDataTable(handler, _
             CommandType.StoredProcedure, "ede.sp_cherche_edit_non_reponse", sqlPdtLimite, sqlPidEdit, sqlPanCd)
            If Not table Is Nothing Then
                ' i counts every result row, including rows whose edition does not load and rows
                ' the department filter drops. With 10 rows, the positions passed to Fill
                ' therefore run against a total of 10 even if fewer views are added.
                Dim i As Integer = 0
                ' A single groupID is shared by every Fill call of this load.
                Dim groupID As Guid = Guid.NewGuid
                For Each dRow As DataRow In table.Rows
                    ' DirectCast needs the column to come back boxed as exactly Integer here, and
                    ' as Byte for Rang below; any other numeric type raises InvalidCastException
                    ' instead of being converted.
                    Dim ed As EditHistoElevage = EditHistoElevage.Load(DirectCast(dRow.Item("IdEditHisto"), Integer))
                    ' Rows whose edition cannot be loaded are skipped without an error.
                    If Not ed Is Nothing Then
                        '# récupération de la vue despoint qui nous intéresse
                        Dim histoView As New EditHistoViewElevage(ed, DirectCast(dRow.Item("Rang"), Byte))
                        ' Department filtering is done here in memory on the tiers identifier, not
                        ' in the query. DalteRio keeps identifiers starting with "67", Haut-Rhin
                        ' those starting with "68", and any other department keeps every row.
                        If dept = Departement.DalteRio Then
                            If histoView.IdentifiantTiers.StartsWith("67", System.StringComparison.Ordinal) Then
                                col.Fill(False, histoView, i, table.Rows.Count, groupID)
                            End If
                        ElseIf dept = Departement.HautRhin Then
                            If histoView.IdentifiantTiers.StartsWith("68", System.StringComparison.Ordinal) Then
                                col.Fill(False, histoView, i, table.Rows.Count, groupID)
                            End If
                        Else
                            col.Fill(False, histoView, i, table.Rows.Count, groupID)
                        End If
                    End If
                    i += 1
                Next
            End If
            DisconnectDataProcessingEvents(col, workerDataBase, handler)
            Return col
        End Function
        ''' <summary>
        ''' Same three passes as Load_Tiers, starting from the editions of a publipostage model in
        ''' the given edition mode.
        ''' </summary>
        Private Shared Function Load_ModeleMode(ByVal idModele As IdPublipostage, ByVal modeEdit As GallaTor.Objets.Editions.ModeEdition, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoViewElevageCollection
            'Chargement des EditHisto rapportés au modèle et au mode d'édition spécifiés
            Dim queryResultEditHisto As IEnumerable(Of EditHistoElevage) = _
                From ed As EditHistoElevage In EditHistoElevageCollection.Load(idModele, modeEdit, handler) _
                    Where ed.Modele IsNot Nothing

            ' Génération des vues avec modèles non null
            Dim histoView = NewInstance(queryResultEditHisto)

            'on ordonne par date de lancement décroissant l'Editions chargées
            Return NewInstance(From v As EditHistoViewElevage In histoView Order By v.DateHeureEdition Descending)
        End Function
#End Region

#End Region
    End Class

    ''' <summary>
    ''' Objet référence d'une édition historisée dans le système d'information de l'Élevage.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class EditLinkedObjectElevage
        Inherits GallaTor.Objets.Editions.BaseEditLinkedObject

#Region " Constructeurs "
        ''' <summary>
        ''' Crée un nouvel objet référencé par une édition historisée.
        ''' </summary>
        ''' <param name="id">Identifiant.</param>
        ''' <param name="type">Type d'objet référencé.</param>
        Public Sub New(ByVal id As Integer, ByVal type As LinkedObject)
            MyBase.New(id, type)
        End Sub
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Serialization "
        <Security.SecurityCritical()> _
        <Security.Permissions.SecurityPermission( _
                    Security.Permissions.SecurityAction.Assert, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region " Propriétés "
        ''' <summary>
        ''' Exposes the number stored by the base as the LinkedObject enum in both directions; enum
        ''' casts do not validate, so a number that matches no member still converts.
        ''' </summary>
        Public Shadows Property TypeObjet() As LinkedObject
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return CType(MyBase.TypeObjet, LinkedObject)
            End Get
            <System.Diagnostics.DebuggerStepThrough()> Set(ByVal value As LinkedObject)
                MyBase.TypeObjet = CInt(value)
            End Set
        End Property
#End Region

    End Class
#End Region

End Namespace
