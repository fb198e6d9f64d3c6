' Keeps an in-memory catalogue of the rights a subclass declares for one application and
' synchronises it with the rights stored for that application. The catalogue is built lazily on
' the first AddDroit, GetDroit or UpdateDB call, which seeds MAIN and then runs the subclass's
' PopulateData. UpdateDB then takes four steps: it relabels stored rights that are still declared,
' sends stored rights no longer declared through DeleteWithProfils, appends the new ones, and
' saves the list inside a transaction.
Imports Lordaren.Progs.Data

Namespace Lordaren.Progs.Objets.Security
    Public MustInherit Class BaseTypeDroitUpdater
        ''' <summary>
        ''' Key of the right always registered first, so a subclass adding MAIN again gets False
        ''' from AddDroit.
        ''' </summary>
        Public Const MAIN As String = "MAIN"

        Public MustOverride ReadOnly Property Application() As LordarenApplication

        Private _InnerDictionary As Dictionary(Of String, TypeDroit)

        Private _DataInitialized As Boolean

        Protected Sub New()
            _DataInitialized = False
        End Sub

        Protected Sub ReloadData()
            _DataInitialized = False
            LoadData()
        End Sub

        Private Sub LoadData()
            If Not _DataInitialized Then
                _InnerDictionary = New Dictionary(Of String, TypeDroit)
                ' The flag is set before AddDroit and PopulateData run because AddDroit calls
                ' LoadData again; without it the load would recurse endlessly.
                _DataInitialized = True
                'ON INITIALISE LES DROITS PAR DEFAUT DEFINIS PAR LE PARENT
                Me.AddDroit(MAIN, "Accès principal au programme")
                'ON PREPARE LES DROITS A METTRE A JOUR
                Me.PopulateData()
            End If
        End Sub

        Protected MustOverride Sub PopulateData()

        ''' <summary>
        ''' Returns False and keeps the first label when id is already declared; each new right is
        ''' bound to the subclass's Application.
        ''' </summary>
        Protected Function AddDroit(ByVal id As String, ByVal libelle As String) As Boolean
            LoadData()
            Dim ret As Boolean
            Dim td As New TypeDroit With {.IdTypeDroit = id, _
                                          .Application = Me.Application, _
                                          .Libelle = libelle}
            If Not _InnerDictionary.ContainsKey(id) Then
                _InnerDictionary.Add(id, td)
                ret = True
            Else
                ret = False
            End If
            Return ret
        End Function

        Protected Function GetDroit(ByVal id As String) As TypeDroit
            LoadData()
            If Not _InnerDictionary.ContainsKey(id) Then
                Return Nothing
            End If
            Return _InnerDictionary(id)
        End Function

        Public Function UpdateDB() As Boolean
            LoadData()
            ' The loop below removes matched rights from the dictionary, so the catalogue is
            ' flagged for a rebuild on its next use.
            _DataInitialized = False

            'ON RECUPERE LES DROITS PRESENTS EN BASE POUR L'APP
            Dim oDoitBefore As TypeDroitCollection = TypeDroitCollection.Load(Me.Application)
            Dim droitsmaj As New List(Of TypeDroit)
            'ON TORCHE AU SEUL LES DROITS SUPPRIMES QUI N'ONT JAMAIS ETE AFFECTES A UN PROFIL
            'POUR LES AUTRES ON LES CONSERVE EN BASE
            For Each d In oDoitBefore
                ' Example: declared MAIN and EDIT, stored MAIN and OLD. MAIN takes the declared
                ' label, OLD goes through DeleteWithProfils, and EDIT, still left in the
                ' dictionary afterwards, is saved as a new right.
                If _InnerDictionary.ContainsKey(d.IdTypeDroit) Then
                    d.Libelle = _InnerDictionary(d.IdTypeDroit).Libelle
                    droitsmaj.Add(d)
                    _InnerDictionary.Remove(d.IdTypeDroit)
                Else
                    If Not d.DeleteWithProfils Then
                        ' A refused deletion ends UpdateDB with False before the transaction is
                        ' opened, so no right is saved.
                        Return False
                    End If
                    droitsmaj.Add(d)
                End If
            Next
            'ON REPORTE LES NOUVEAUX DROITS
            For Each d In _InnerDictionary.Values
                droitsmaj.Add(d)
            Next

            'ON ECRIT LES DROITS DANS LA BASE
            Using work As ProgsDataWorker = ProgsDataWorker.NewInstance
                Dim transID As Guid = work.BeginTransaction
                For Each td In droitsmaj
                    If Not td.SaveToDatabase() Then
                        work.RollbackTransaction(transID)
                        Return False
                    End If
                Next
                work.CommitTransaction(transID)
            End Using

            Return True
        End Function

    End Class
End Namespace
