Imports System.Collections.ObjectModel
Imports System.Reflection
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Microsoft.Data.SqlClient

Namespace Editions.Publipostages

    ''' <summary>
    ''' Catalogue des modèles d'édition de la facturation : un modèle par publipostage dérivé des
    ''' publipostages de base de la facturation, dans cet assemblage et dans ceux qui le
    ''' référencent (les publipostages de chaque site).
    ''' </summary>
    Public NotInheritable Class FacturationEditionsCatalogue
        Inherits BaseEditionsCatalogue(Of FacturationModeleEdition)

        ''' <summary>
        ''' The constructor is private, so instances come only from NewInstance, which also loads
        ''' the models.
        ''' </summary>
        Private Sub New()
            MyBase.New(Assembly.GetExecutingAssembly, True,
                       GetType(FacturationBasePublipostage(Of GallaTor.Objets.Core.DataEntity)),
                       GetType(FacturationBaseMonoGroupPublipostage(Of GallaTor.Objets.Core.DataEntity)),
                       GetType(FacturationBaseArchivePublipostage(Of GallaTor.Objets.Core.DataEntity)))
        End Sub

        ''' <summary>
        ''' The base hands each publipostage over as Object, and CType casts it to
        ''' IFacturationCapaciteEdition. A type that does not implement that interface throws
        ''' InvalidCastException here.
        ''' </summary>
        Protected Overrides Function InstancierModele(ByVal publipostage As Object) As FacturationModeleEdition
            Return New FacturationModeleEdition(CType(publipostage, IFacturationCapaciteEdition))
        End Function

        ''' <summary>
        ''' Commandes qui remplacent la table des types d'édition de la facturation par les modèles
        ''' du catalogue (la contrainte de l'historique est suspendue le temps du remplacement).
        ''' </summary>
        Public ReadOnly Property UpdateEditionsCommands As Collection(Of SqlCommand)
            Get
                ' The commands have no connection attached, so the caller must supply one and run
                ' them in list order. Disabling the history foreign key before the DELETE lets
                ' type rows that history rows still reference be removed.
                Dim l As New Collection(Of SqlCommand)
                l.Add(New SqlCommand("ALTER TABLE dbo.FAC_EDI_HISTO NOCHECK CONSTRAINT [FAC_EDI_HISTO_fk2];"))
                l.Add(New SqlCommand("DELETE FROM dbo.FAC_EDI_TYPEEDITION;"))
                ' One parameterised INSERT is added per catalogue model. With 3 models the list
                ' holds 6 commands: disable, delete, 3 inserts and re-enable.
                For Each ed In MyBase.Dictionary.Values
                    Dim insert As New SqlCommand("INSERT INTO dbo.FAC_EDI_TYPEEDITION (IdEdition, Libelle) VALUES (@IdEdition, @Libelle);")
                    insert.Parameters.AddWithValue("@IdEdition", ed.CodeModele)
                    insert.Parameters.AddWithValue("@Libelle", ed.Titre)
                    l.Add(insert)
                Next
                ' CHECK CONSTRAINT without WITH CHECK turns the key back on for later writes
                ' without rechecking existing history rows against the new type list.
                l.Add(New SqlCommand("ALTER TABLE dbo.FAC_EDI_HISTO CHECK CONSTRAINT [FAC_EDI_HISTO_fk2];"))
                Return l
            End Get
        End Property

        Friend Sub LoadEditions()
            ' This is called once for each instance created by NewInstance, inside its lock.
            MyBase.InternalLoadEditions()
        End Sub

        Public Function GetEditions(ByVal filterAnnee As Annee) As FacturationModeleEditionCollection
            Return New FacturationModeleEditionCollection(From ed In MyBase.Dictionary.Values Where ed.Annees.Contains(filterAnnee))
        End Function

        Public Function GetEditions(ByVal filterAnnee As Annee, ByVal filterOrganisme As String) As FacturationModeleEditionCollection
            ' The non-short-circuit And evaluates both tests, and the organisme must match
            ' CodeOrganisme exactly under VB string equality.
            Return New FacturationModeleEditionCollection(From ed In MyBase.Dictionary.Values Where ed.Annees.Contains(filterAnnee) And ed.CodeOrganisme = filterOrganisme)
        End Function

        ''' <summary>
        ''' Les modèles de l'année et de l'organisme qui ont au moins une des capacités demandées.
        ''' </summary>
        Public Function GetEditions(ByVal filterAnnee As Annee,
                                    ByVal filterOrganisme As String,
                                    ByVal filterCanEditMasse As Boolean,
                                    ByVal filterCanEditPonctuelle As Boolean,
                                    ByVal filterCanEditRelance As Boolean,
                                    ByVal filterCanSuiviReponse As Boolean) As FacturationModeleEditionCollection
            Dim l As New FacturationModeleEditionCollection
            For Each ed In GetEditions(filterAnnee, filterOrganisme)
                ' A model is kept when at least one requested flag and the matching model capacity
                ' are both True. For example, with only filterCanEditRelance set, only models with
                ' CanEditRelance are kept. With all four filters False, the result is empty.
                If (filterCanEditMasse And ed.CanEditMasse) OrElse
                   (filterCanEditPonctuelle And ed.CanEditPonctuelle) OrElse
                   (filterCanEditRelance And ed.CanEditRelance) OrElse
                   (filterCanSuiviReponse And ed.CanSuiviReponse) Then
                    l.Add(ed)
                End If
            Next
            Return l
        End Function

        ''' <summary>
        ''' This is the shared cached catalogue, and it is only read or replaced under _Mylock.
        ''' </summary>
        Private Shared _Instance As FacturationEditionsCatalogue
        Private Shared ReadOnly _Mylock As New Object

        Public Shared Function NewInstance() As FacturationEditionsCatalogue
            SyncLock _Mylock
                ' The catalogue is rebuilt when none exists yet or when the cached one was built
                ' for a different executing assembly full name. Because loading happens inside the
                ' lock, concurrent callers wait and never receive a half-loaded instance.
                If _Instance Is Nothing OrElse _Instance.AssemblyFullName <> Assembly.GetExecutingAssembly.FullName Then
                    _Instance = New FacturationEditionsCatalogue
                    _Instance.LoadEditions()
                End If
                Return _Instance
            End SyncLock
        End Function

    End Class

End Namespace
