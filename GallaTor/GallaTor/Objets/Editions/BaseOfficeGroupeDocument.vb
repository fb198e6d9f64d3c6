Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A group of documents printed together for each entity of type TEntity: Word documents
    ''' (<see cref="BaseWordInteropDocument(Of TEntity)"/>) and reports
    ''' (<see cref="BaseEtatDocument(Of TEntity)"/>), in the order they were added. The derived group
    ''' names its document model and says how its printings are kept in the history: whether they
    ''' are (CanHistoriseEdition), the history entry of a first printing (CreateEditionInitiale) and
    ''' of a reminder (CreateEditionRelance), and how the follow-ups are had (ComportementSuivi).
    ''' </summary>
    Public MustInherit Class BaseOfficeGroupeDocument(Of TEntity As BaseEntity)
        Implements ICapaciteGroupeDocument

        Private ReadOnly _ComportementSuivi As SuiviBehaviour
        Private ReadOnly _Documents As New List(Of IDisposable)

        Protected Sub New(comportementSuivi As SuiviBehaviour)
            _ComportementSuivi = comportementSuivi
        End Sub

#Region "Propriétés"

        Public MustOverride ReadOnly Property CodeModele As Integer Implements ICapaciteGroupeDocument.CodeModele

        Public MustOverride ReadOnly Property Titre As String Implements ICapaciteGroupeDocument.Titre

        Public MustOverride ReadOnly Property HasReedition As Boolean Implements ICapaciteGroupeDocument.HasReedition

        ''' <summary>Whether the group is offered in the lists of documents.</summary>
        Public MustOverride ReadOnly Property ShowInList As Boolean Implements ICapaciteGroupeDocument.ShowInList

        ''' <summary>How the follow-ups of the group's printings are had.</summary>
        Public ReadOnly Property ComportementSuivi As SuiviBehaviour
            Get
                Return _ComportementSuivi
            End Get
        End Property

        ''' <summary>
        ''' The documents of the group, in printing order: each a BaseWordInteropDocument(Of TEntity)
        ''' or a BaseEtatDocument(Of TEntity).
        ''' </summary>
        Public ReadOnly Property Documents As IReadOnlyList(Of IDisposable)
            Get
                Return _Documents
            End Get
        End Property

#End Region

#Region "Historique"

        ''' <summary>Whether the group's printings are kept in the history.</summary>
        Protected MustOverride ReadOnly Property CanHistoriseEdition As Boolean

        ''' <summary>The history entry of a first printing for <paramref name="entity"/>.</summary>
        Protected MustOverride Function CreateEditionInitiale(entity As TEntity, modeEdition As ModeEdition, suiviReponse As Boolean) As IEditHisto

        ''' <summary>The history entry <paramref name="edit"/> once a reminder of it is printed.</summary>
        Protected MustOverride Function CreateEditionRelance(edit As IEditHisto, suiviReponse As Boolean) As IEditHisto

        ''' <summary>The history entry of a first printing, Nothing when the group keeps no history.</summary>
        Friend Function CreerEditionInitiale(entity As TEntity, modeEdition As ModeEdition, suiviReponse As Boolean) As IEditHisto
            If Not CanHistoriseEdition Then Return Nothing
            Return CreateEditionInitiale(entity, modeEdition, suiviReponse)
        End Function

        ''' <summary>The history entry once a reminder is printed, Nothing when the group keeps no history.</summary>
        Friend Function CreerEditionRelance(edit As IEditHisto, suiviReponse As Boolean) As IEditHisto
            If Not CanHistoriseEdition Then Return Nothing
            Return CreateEditionRelance(edit, suiviReponse)
        End Function

#End Region

#Region "Documents"

        Protected Sub AddDocument(document As BaseWordInteropDocument(Of TEntity))
            If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
            _Documents.Add(document)
        End Sub

        Protected Sub AddDocument(document As BaseEtatDocument(Of TEntity))
            If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
            _Documents.Add(document)
        End Sub

#End Region

    End Class

End Namespace
