' Presents one rank of an invoicing edition-history entry as a view object, built around the
' underlying EditHistoFact that holds the data. Most properties read through EditHisto, and saving
' the view saves that entry rather than a view row. Loading reads a row from the view procedure by
' Id and Rang, loads the full EditHistoFact by IDEditHisto and builds the view on it. Deletion
' allows only the latest rank to be removed. It either deletes the whole entry or removes one
' follow-up, after first cancelling the reminder answer on the previous rank.
Imports GallaTor.MathExtensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Editions.SqlServer
Imports GallaTor.BooleanExtensions
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.TypeParsing.TypeParser
Imports GallaTor.DateTypeExtensions.DateExtensions
Imports GallaTor.UI.Core
Imports GallaTor.Extensions
Imports GallaTor.Data.SqlServer
Imports Lordaren.Core.LordarenConstantes
Imports Lordaren.Facturation.Objets

Imports Lordaren.InterServices.Manager
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Editions

   ''' <summary>
   ''' Représente la vue d'historisation d'une édition.
   ''' </summary>
   <Serializable()>
   Public NotInheritable Class EditHistoViewFact
      Inherits SqlServerBaseEditHistoView
      Implements ICopyable(Of EditHistoViewFact)

#Region " Declarations "

      ''' <summary>
      ''' Constructeur par défaut
      ''' </summary>
      ''' <param name="editHisto">Ligne d'édition historisée mère (nouvelle édition</param>
      ''' <param name="rang">Rang édition tout en bas</param>
      ''' <remarks></remarks>
      Public Sub New(ByVal editHisto As EditHistoFact, ByVal rang As Byte)
         ' rang is the follow-up rank of editHisto that this view shows.
         MyBase.New(editHisto, rang)
      End Sub

      ''' <summary>
      ''' Constructeur à partir d'un enregistrement de données
      ''' </summary>
      ''' <param name="dRow"></param>
      ''' <param name="rowPosition"></param>
      ''' <remarks></remarks>
      Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
         MyBase.New(dRow, rowPosition)
      End Sub

      ''' <summary>
      ''' Constructeur à partir des données sérialisées
      ''' </summary>
      ''' <param name="info"></param>
      ''' <param name="context"></param>
      ''' <remarks></remarks>
      Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                      ByVal context As System.Runtime.Serialization.StreamingContext)
         MyBase.New(info, context)
      End Sub

      <System.Security.SecurityCritical()>
      Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
         MyBase.GetObjectData(info, context)
      End Sub

#End Region

#Region " Propriétés d'accès "

      ''' <summary>
      ''' Retourne la dénomination du tiers
      ''' </summary>
      Public Overrides ReadOnly Property DenominationTiers As String
         Get
            ' Third-party display values come from the underlying entry, not from the view row, so
            ' they throw if EditHisto is Nothing.
            Return Me.EditHisto.DenominationTiers
         End Get
      End Property

      ''' <summary>
      ''' Retourne la dénomination courte du tiers
      ''' </summary>
      Public Overrides ReadOnly Property DenominationCourteTiers As String
         Get
            Return Me.EditHisto.DenominationCourteTiers
         End Get
      End Property

      ''' <summary>
      ''' Retourne la commune principale du correspondant
      ''' </summary>
      Public Overrides ReadOnly Property CommuneTiers As String
         Get
            Return Me.EditHisto.CommuneTiers
         End Get
      End Property

      ''' <summary>
      ''' Retourne l'identifiant du tiers
      ''' </summary>
      Public Overrides ReadOnly Property IdentifiantTiers As String
         Get
            Return Me.EditHisto.IdentifiantTiers
         End Get
      End Property


      ''' <summary>
      ''' A typed wrapper over CopyCore. The cast throws InvalidCastException if CopyCore returns
      ''' another type.
      ''' </summary>
      Public Shadows Function Copy() As EditHistoViewFact Implements ICopyable(Of EditHistoViewFact).Copy
         Return CType(Me.CopyCore(), EditHistoViewFact)
      End Function

#End Region

#Region " Initialisation - chargement des données "

      Protected Overrides ReadOnly Property ReloadDataRow As DataRow
         Get
            ' Reload uses Id and Rang, the same key that Load takes.
            Return EditHistoViewFact.ReadData(Me.Id, Me.Rang)
         End Get
      End Property

#End Region

#Region " Sauvegarde des données "

      ''' <summary>
      ''' Recherche et retourne le travailleur de données lié à cet objet et qui sera utilisé pour effectuer les opérations de mise à jour dans la base de données et de gestion de transactions (le cas échéant).
      ''' </summary>
      Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
         Get
            Return InterServicesDataWorker.NewInstance
         End Get
      End Property

      Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
         ' The view has no save procedure of its own. It saves EditHisto and turns success into a
         ' QueryResult of 1 and failure into -1 for the base result handling.
         Return Me.ProcessEntityWithUpdateResults(New QueryResult(If(Me.EditHisto.SaveToDatabase(), 1, -1)))
      End Function

#End Region

#Region " Chargement des données à partir d'un enregistrement "

      Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
         If (dRow Is Nothing) Then
            Throw New ArgumentNullException("dRow")
         End If

         ' Only IDEditHisto and Rang are read from the row. Everything else comes from the
         ' separately loaded EditHistoFact.
         Dim edit As EditHistoFact = EditHistoFact.Load(CInt(dRow("IDEditHisto")))
         If (edit Is Nothing) Then
            Throw New InvalidOperationException("L'initialisation de l'objet <EditHistoViewFact> à partir de la base de données a échouée car il n'a pas été possible de charger correctement l'objet <EditHistoFact> sous-jacent.")
         End If
         ' CByte throws OverflowException if the Rang column falls outside 0 to 255.
         Me.CreateView(edit, CByte(dRow("Rang")))
      End Sub

#End Region

#Region " Suppression "

      ''' <summary>
      ''' The order of the tests matters. An already deleted view returns True at once. A view that
      ''' is not the last rank is refused, so deleting rank 1 while rank 2 exists shows a message
      ''' and returns False.
      ''' </summary>
      Public Overrides Function Delete() As Boolean
         If (Me.DataState = DataState.Deleted) Then
            Return True
         ElseIf (Not Me.EstDernierRang) Then
            Call UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, "La suppression de cette édition est impossible car elle n'est pas la dernière en date.")
            Return False
         Else
            ' A lone follow-up at rank 0 removes the whole history entry. In every other case only
            ' this rank's follow-up is removed. The And here evaluates both sides.
            If ((Me.EditHisto.Suivis.Count = 1) And (Me.Rang = 0)) Then
               If (Not Me.EditHisto.Delete()) Then
                  Return False
               End If
            Else

               Dim rang As Byte = Me.Rang

               ' Before rank n is removed, the reminder answer on rank n - 1 is cancelled. For
               ' example, deleting rank 2 acts on Suivis(1). Invoice links use
               ' AnnulerRelanceReponseEditionSuivie, and other links use
               ' AnnulerRelanceReponseEdition.
               If Me.EditHisto.ExternalLink.TypeObjet = LinkedObject.Facture Then
                  Me.EditHisto.Suivis(rang - 1).AnnulerRelanceReponseEditionSuivie()

               Else
                  Me.EditHisto.Suivis(rang - 1).AnnulerRelanceReponseEdition()
               End If


               ' If removing the follow-up fails, the method returns False and the view is left
               ' undeleted.
               If Not Me.EditHisto.DeleteSuivi(rang) Then

                  Return False
               End If
            End If

            ' Base deletion runs only after the entry or the follow-up has been removed
            ' successfully.
            Return MyBase.Delete()
         End If

      End Function
#End Region

#Region " Propriétés d'accès "

      Public Overrides ReadOnly Property IdentiteEntiteMetier As String
         Get
            ' Joins the Id and the rank through the number-formatting extensions. For example, Id
            ' 42 at rank 3 yields 42, then " - Rang:", then 3.
            Return Me.Id.ToNumberInvariantString() & " - Rang:" & Me.Rang.ToNumberString()
         End Get
      End Property

      Public Overrides ReadOnly Property TypeEntiteMetier As String
         Get
            Return "Vue Edition historisée (Facturation)"
         End Get
      End Property

      ''' <summary>
      ''' Narrows the base InternalEditHisto to EditHistoFact. The cast throws if the held entry is
      ''' of another type.
      ''' </summary>
      Public Overloads ReadOnly Property EditHisto As EditHistoFact
         Get
            Return CType(Me.InternalEditHisto, EditHistoFact)
         End Get
      End Property

      ''' <summary>
      ''' Retourne le tiers auquel est lié l'action
      ''' </summary>
      Public ReadOnly Property Tiers As Lordaren.InterServices.Objets.Tiers
         Get
            Return Me.EditHisto.Tiers
         End Get
      End Property

      ''' <summary>
      ''' Retourne l'année de l'action.
      ''' </summary>
      Public ReadOnly Property Annee As GallaTor.Objets.References.Annee
         Get
            Return Me.EditHisto.Annee
         End Get
      End Property

      ''' <summary>
      ''' Retourne l'année de l'action.
      ''' </summary>
      Public ReadOnly Property AnneeNotation4Chiffes As String
         Get
            ' Returns the four-digit form of the year, and throws if EditHisto or its Annee is
            ' Nothing.
            Return Me.EditHisto.Annee.Notation4Chiffres
         End Get
      End Property

      ''' <summary>
      ''' Retourne le code de l'organisme associé à l'action, le cas échéant.
      ''' </summary>
      Public ReadOnly Property CodeOrganisme As String
         Get
            Return Me.EditHisto.CodeOrganisme
         End Get
      End Property

      ''' <summary>
      ''' Retourne l'organisme associé à l'action, le cas échéant.
      ''' </summary>
      Public ReadOnly Property Organisme As Lordaren.InterServices.Objets.Organisme
         Get
            Return Me.EditHisto.Organisme
         End Get
      End Property


      Public ReadOnly Property LibelleOrganismeNomCourt As String
         Get
            Return Me.EditHisto.LibelleOrganismeNomCourt
         End Get
      End Property

      Public ReadOnly Property LibelleOrganismeNomLong As String
         Get
            Return Me.EditHisto.LibelleOrganismeNomLong
         End Get
      End Property

      ''' <summary>
      ''' Retourne l'objet lié à cette facture
      ''' </summary>
      Public Overloads ReadOnly Property ExternalLink As EditLinkedObjectFact
         Get
            ' Narrows the base link to EditLinkedObjectFact, which gives access to the
            ' invoicing-specific link type.
            Return CType(MyBase.ExternalLink, EditLinkedObjectFact)
         End Get
      End Property

      Public ReadOnly Property LinkedFacture As Facture
         Get
            Return Me.EditHisto.LinkedFacture
         End Get
      End Property

      Public ReadOnly Property LinkedCommande As Commande
         Get
            Return Me.EditHisto.LinkedCommande
         End Get
      End Property

      Public ReadOnly Property Modele As FacturationModeleEdition
         Get
            Return Me.EditHisto.Modele
         End Get
      End Property

#End Region

#Region " Chargement des données "

      ''' <summary>
      ''' Reads one row from the view procedure, keyed by the history Id and the rank.
      ''' </summary>
      Private Shared Function ReadData(ByVal idEditHisto As Integer, ByVal rang As Byte) As DataRow
         Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                                                                                                 "dbo.sp_get_V_FAC_EDI_HISTO", _
                                                                                                 New SqlParameter("@IdEditHisto", idEditHisto), _
                                                                                                 New SqlParameter("@Rang", rang))
      End Function

      ''' <summary>
      ''' Returns Nothing when no row matches. Otherwise it builds the view from row position 1.
      ''' </summary>
      Public Shared Function Load(ByVal idEditHisto As Integer, ByVal rang As Byte) As EditHistoViewFact
         Dim dRow As DataRow = EditHistoViewFact.ReadData(idEditHisto, rang)
         If (dRow IsNot Nothing) Then
            Return New EditHistoViewFact(dRow, 1)
         Else
            Return Nothing
         End If
      End Function

#End Region

   End Class
End Namespace
