' Holds the Elevage edition models as one shared catalogue that NewInstance builds and loads under
' a lock. Loading fills the base Dictionary, and InstancierModele turns each publipostage object
' into an ElevageModeleEdition. The GetEditions overloads filter those models by year,
' organisation and capability. UpdateEditionsCommands turns the same set into a script that
' rebuilds the edition-type reference table.
Option Strict On

Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Reflection
Imports Lordaren.Elevage.Editions.GroupeDocuments
Imports Lordaren.Elevage.Editions.Publipostages
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Namespace Elevage.Editions

   Public NotInheritable Class ElevageEditionsCatalogue
      Inherits BaseEditionsCatalogue(Of ElevageModeleEdition)

      ''' <summary>
      ''' Private, so instances only come from NewInstance. The base catalogue receives the
      ''' executing assembly and the three Elevage publipostage bases, each closed over DataEntity.
      ''' </summary>
      Private Sub New()
         MyBase.New(Assembly.GetExecutingAssembly, True, GetType(ElevageBasePublipostage(Of GallaTor.Objets.Core.DataEntity)), GetType(ElevageBaseMonoGroupPublipostage(Of GallaTor.Objets.Core.DataEntity)), GetType(ElevageBaseArchivePublipostage(Of GallaTor.Objets.Core.DataEntity)))
      End Sub

      ''' <summary>
      ''' CType throws InvalidCastException for an object that does not implement
      ''' IElevageCapaciteEdition.
      ''' </summary>
      Protected Overrides Function InstancierModele(ByVal publipostage As Object) As ElevageModeleEdition
         Return New ElevageModeleEdition(CType(publipostage, IElevageCapaciteEdition))
      End Function

      ''' <summary>
      ''' Order matters here. EDI_HISTO_fk is switched off before ref.EDI_TYPEEDITION is emptied,
      ''' and it is switched back on only after every model has been reinserted. Single quotes in
      ''' titles are doubled: code 12 titled L'état gives VALUES (12, 'L''état'). Each read builds a
      ''' new list from the current Dictionary.
      ''' </summary>
      Public ReadOnly Property UpdateEditionsCommands As Collection(Of String)
         Get
            Dim l As New Collection(Of String)
            l.Add("ALTER TABLE ede.EDI_HISTO NOCHECK CONSTRAINT [EDI_HISTO_fk];")
            l.Add("DELETE FROM ref.EDI_TYPEEDITION;")
            For Each ed In MyBase.Dictionary.Values
               l.Add(StringExtensions.ToFormatInvariant("INSERT INTO ref.EDI_TYPEEDITION (IdEdition, Libelle) VALUES ({0}, '{1}');", New Object() {ed.CodeModele, ed.Titre.Replace("'", "''")}))
            Next
            l.Add("ALTER TABLE ede.EDI_HISTO CHECK CONSTRAINT [EDI_HISTO_fk];")
            Return l
         End Get
      End Property

      Friend Sub LoadEditions()
         MyBase.InternalLoadEditions()
      End Sub

      Public Function GetEditions(ByVal filterAnnee As Annee) As ElevageModeleEditionCollection
         Return New ElevageModeleEditionCollection((From ed In MyBase.Dictionary.Values Where ed.Annees.Contains(filterAnnee)))
      End Function

      Public Function GetEditions(ByVal filterAnnee As Annee, ByVal filterOrganisme As String) As ElevageModeleEditionCollection
         Return New ElevageModeleEditionCollection((From ed In MyBase.Dictionary.Values Where ed.Annees.Contains(filterAnnee) And ed.CodeOrganisme = filterOrganisme))
      End Function

      ''' <summary>
      ''' A model of the year and organisation is kept when at least one requested flag matches a
      ''' capability it has, and the ElseIf chain adds it at most once. Asking only for relance
      ''' keeps a CanEditRelance model and drops a model that is only CanEditMasse. With all four
      ''' flags False, the result is empty.
      ''' </summary>
      Public Function GetEditions(ByVal filterAnnee As Annee,
                                  ByVal filterOrganisme As String,
                                  ByVal filterCanEditMasse As Boolean,
                                  ByVal filterCanEditPonctuelle As Boolean,
                                  ByVal filterCanEditRelance As Boolean,
                                  ByVal filterCanSuiviReponse As Boolean) As ElevageModeleEditionCollection
         Dim l As New ElevageModeleEditionCollection

         For Each ed In GetEditions(filterAnnee, filterOrganisme)
            If filterCanEditMasse And ed.CanEditMasse Then
               l.Add(ed)
            ElseIf filterCanEditPonctuelle And ed.CanEditPonctuelle Then
               l.Add(ed)
            ElseIf filterCanEditRelance And ed.CanEditRelance Then
               l.Add(ed)
            ElseIf filterCanSuiviReponse And ed.CanSuiviReponse Then
               l.Add(ed)
            End If
         Next

         Return l
      End Function

      Private Shared _Instance As ElevageEditionsCatalogue
      Private Shared ReadOnly _Mylock As New Object

      ''' <summary>
      ''' Rebuilds and reloads the catalogue when none exists or when its AssemblyFullName differs
      ''' from the executing assembly's full name. Creation and loading both run inside the lock, so
      ''' a concurrent caller waits rather than receiving a half-loaded catalogue.
      ''' </summary>
      Public Shared Function NewInstance() As ElevageEditionsCatalogue
         SyncLock _Mylock
            If _Instance Is Nothing Then
               _Instance = New ElevageEditionsCatalogue
               _Instance.LoadEditions()
            ElseIf _Instance.AssemblyFullName <> Assembly.GetExecutingAssembly.FullName Then
               _Instance = New ElevageEditionsCatalogue
               _Instance.LoadEditions()
            End If

            Return _Instance
         End SyncLock
      End Function

   End Class

End Namespace
