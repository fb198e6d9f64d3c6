Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions

Namespace Elevage.Objets.OpCom

    ''' <summary>
    ''' Classe de collection de <see cref="FichierOpCom"/>.
    ''' </summary>
    <Serializable>
    Public NotInheritable Class FichierOpComCollection

        Inherits BaseEntityCollection(Of FichierOpCom)

#Region "Public"

        ''' <summary>
        ''' The class adds no state of its own, so the base class writes the whole content.
        ''' </summary>
        <Security.SecurityCritical>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#Region "Protected"

#End Region

#Region "Private"

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe <see cref="FichierOpComCollection"/>.
        ''' </summary>
        Private Sub New()

            ' The constructor is private, so instances are created only through NewInstance or the
            ' Load methods.
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe <see cref="FichierOpComCollection"/>.
        ''' </summary>
        ''' <param name="info"> Informations de sérialisation. </param>
        ''' <param name="context"> Contexte de sérialisation. </param>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            ' The serializer reaches this constructor by reflection even though it is private.
            ' Removing it breaks deserialization.
            MyBase.New(info, context)

        End Sub

#End Region

#Region "Public"

        ''' <summary>
        ''' Indique le nombre de fichiers traités.
        ''' </summary>
        Public ReadOnly Property NombreFichiersTraites() As Integer
            Get
                ' The count is computed again on every access by scanning all items.
                Return (From f In Items
                        Where f.Statut = StatutFichierOpCom.Traite).Count
            End Get
        End Property

        ''' <summary>
        ''' Indique le nombre de fichiers en erreur.
        ''' </summary>
        Public ReadOnly Property NombreFichiersEnErreur() As Integer
            Get
                ' Files in any other status are counted neither here nor in NombreFichiersTraites.
                ' The two counts can therefore add up to less than the number of items.
                Return (From f In Items
                        Where f.Statut = StatutFichierOpCom.EnErreur).Count
            End Get
        End Property

        ''' <summary>
        ''' Réinitialise le statut de traitement de l'ensemble des fichiers de la collection.
        ''' </summary>
        Public Sub ResetAllStatut()

            For Each mvt In Me.Items

                mvt.ResetStatut()

            Next

        End Sub

        ''' <summary>
        ''' Crée une nouvelle instance de la classe <see cref="FichierOpComCollection"/>.
        ''' </summary>
        ''' <returns> Nouvelle instance de la classe <see cref="FichierOpComCollection"/>. </returns>
        Public Shared Function NewInstance() As FichierOpComCollection

            Return New FichierOpComCollection

        End Function

        ''' <summary>
        ''' Crée une nouvelle instance de la classe <see cref="FichierOpComCollection"/>.
        ''' </summary>
        ''' <param name="queryResult"> Résultat de requête pour initialiser la collection. </param>
        ''' <returns> Nouvelle instance de la classe <see cref="FichierOpComCollection"/>. </returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of FichierOpCom)) As FichierOpComCollection

            ' The collection is filled from the query result here, which includes the sorted query
            ' built by LoadStructureAnneeSemaine.
            Dim _List As FichierOpComCollection = NewInstance()
            _List.InitializeCollection(queryResult)

            Return _List

        End Function

        ''' <summary>
        ''' Charge la collection de maniere synchrone.
        ''' </summary>
        ''' <param name="rootDir"> Répertoire racine devant accueillir les fichiers. </param>
        ''' <param name="entreFilePattern">Renseigne le masque de recherche des fichiers d'entrée des Op'Com.
        ''' <example>La valeur *.mvt donnera tous les fichiers ayant l'extension .mvt.</example></param>
        ''' <param name="sortieFilePattern">Renseigne le masque de recherche des fichiers de sortie des Op'Com.
        ''' <example>La valeur *.mvt donnera tous les fichiers ayant l'extension .mvt.</example></param>
        ''' <param name="mode"> Mode de recherche des fichiers. </param>
        ''' <returns> Liste de fichiers. </returns>
        Public Shared Function Load(ByVal rootDir As IO.DirectoryInfo, ByVal entreFilePattern As String, ByVal sortieFilePattern As String, ByVal mode As FindFilesOpComMode) As FichierOpComCollection

            Return InnerLoad(rootDir, entreFilePattern, sortieFilePattern, mode, Nothing)

        End Function

        ''' <summary>
        ''' Charge la collection de maniere synchrone.
        ''' </summary>
        ''' <param name="rootDir"> Répertoire racine devant accueillir les fichiers. </param>
        ''' <param name="entreFilePattern">Renseigne le masque de recherche des fichiers d'entrée des Op'Com.
        ''' <example>La valeur *.mvt donnera tous les fichiers ayant l'extension .mvt.</example></param>
        ''' <param name="sortieFilePattern">Renseigne le masque de recherche des fichiers de sortie des Op'Com.
        ''' <example>La valeur *.mvt donnera tous les fichiers ayant l'extension .mvt.</example></param>
        ''' <param name="mode"> Mode de recherche des fichiers. </param>
        ''' <param name="progress"> Elément permettant de definir les indicateurs de progression. </param>
        ''' <returns> Liste de fichiers. </returns>
        Private Shared Function InnerLoad(ByVal rootDir As IO.DirectoryInfo, ByVal entreFilePattern As String, ByVal sortieFilePattern As String, ByVal mode As FindFilesOpComMode, ByVal progress As IProgress(Of ProgressInfo)) As FichierOpComCollection

            ' An empty pattern is rejected with ArgumentNullException, just as Nothing is.
            If rootDir Is Nothing Then Throw New ArgumentNullException("rootDir")
            If String.IsNullOrEmpty(entreFilePattern) Then Throw New ArgumentNullException("entreFilePattern")
            If String.IsNullOrEmpty(sortieFilePattern) Then Throw New ArgumentNullException("sortieFilePattern")

            ' NonDefini is rejected on purpose. Any other value without a case, including an
            ' integer cast to the enum, is rejected and its value is put in the message.
            Select Case mode

                Case FindFilesOpComMode.NonDefini

                    Throw New ArgumentException("Le mode de recherche n'est pas défini.", "mode")

                Case FindFilesOpComMode.StructureAnneeSemaine

                    Return LoadStructureAnneeSemaine(rootDir, entreFilePattern, sortieFilePattern, progress)

                Case Else

                    Throw New ArgumentException("La valeur {0} de mode de recherche n'est pas reconnue.".ToFormatInvariant(mode), "mode")

            End Select

        End Function

        ''' <summary>
        ''' Charge la collection de maniere synchrone pour une structure de rangement par année et par semaine.
        ''' </summary>
        ''' <param name="rootDir"> Répertoire racine devant accueillir les fichiers. </param>
        ''' <param name="entreFilePattern">Renseigne le masque de recherche des fichiers d'entrée des Op'Com.
        ''' <example>La valeur *.mvt donnera tous les fichiers ayant l'extension .mvt.</example></param>
        ''' <param name="sortieFilePattern">Renseigne le masque de recherche des fichiers de sortie des Op'Com.
        ''' <example>La valeur *.mvt donnera tous les fichiers ayant l'extension .mvt.</example></param>
        ''' <param name="progress"> Elément permettant de definir les indicateurs de progression. </param>
        ''' <returns> Liste de fichiers. </returns>
        Private Shared Function LoadStructureAnneeSemaine(ByVal rootDir As IO.DirectoryInfo, ByVal entreFilePattern As String, ByVal sortieFilePattern As String, ByVal progress As IProgress(Of ProgressInfo)) As FichierOpComCollection

            ' These checks repeat those of InnerLoad so that this method keeps the same
            ' preconditions when it is called directly.
            If rootDir Is Nothing Then Throw New ArgumentNullException("rootDir")
            If String.IsNullOrEmpty(entreFilePattern) Then Throw New ArgumentNullException("entreFilePattern")
            If String.IsNullOrEmpty(sortieFilePattern) Then Throw New ArgumentNullException("sortieFilePattern")

            Dim _Result As New FichierOpComCollection

            'find results
            Dim files_entree() As String = System.IO.Directory.GetFiles(rootDir.ToString(), entreFilePattern, IO.SearchOption.AllDirectories)
            Dim files_sortie() As String = System.IO.Directory.GetFiles(rootDir.ToString(), sortieFilePattern, IO.SearchOption.AllDirectories)

            Dim _Counter As Integer = 0
            ' The total covers both lists, so the counter runs across both loops. For example, 3
            ' entry files and 2 exit files are reported as 1/5 to 5/5.
            Dim _Total As Integer = files_entree.Length + files_sortie.Length

            For Each searchResult In files_entree

                ' The counter goes up before the report, so the first report is 1, not 0, and the
                ' last one equals _Total.
                _Counter += 1
                ' Progress is optional, and the synchronous Load always passes Nothing.
                If progress IsNot Nothing Then
                    progress.Report(New ProgressInfo(_Counter, _Total, searchResult))
                End If

                _Result.Add(New FichierOpCom(searchResult, TypeMouvementOpCom.Entree, FindFilesOpComMode.StructureAnneeSemaine))

            Next

            For Each searchResult In files_sortie

                _Counter += 1
                If progress IsNot Nothing Then
                    progress.Report(New ProgressInfo(_Counter, _Total, searchResult))
                End If

                _Result.Add(New FichierOpCom(searchResult, TypeMouvementOpCom.Sortie, FindFilesOpComMode.StructureAnneeSemaine))

            Next

            ' Two Order By clauses sort twice, so the final order is by Semaine.
            ' Enumerable.OrderBy is stable, so files of the same week keep the entry-before-exit
            ' order from the first sort, as far as the enum values give that order.
            Return NewInstance((From f In _Result Order By f.TypeMouvement Order By f.Semaine))

        End Function

        ''' <summary>
        ''' Charge la collection de maniere asynchrone.
        ''' </summary>
        ''' <param name="rootDir"> Répertoire racine devant accueillir les fichiers. </param>
        ''' <param name="entreFilePattern">Renseigne le masque de recherche des fichiers d'entrée des Op'Com.
        ''' <example>La valeur *.mvt donnera tous les fichiers ayant l'extension .mvt.</example></param>
        ''' <param name="sortieFilePattern">Renseigne le masque de recherche des fichiers de sortie des Op'Com.
        ''' <example>La valeur *.mvt donnera tous les fichiers ayant l'extension .mvt.</example></param>
        ''' <param name="mode"> Mode de recherche des fichiers. </param>
        ''' <returns> Liste de fichiers. </returns>
        Public Shared Async Function LoadAsync(ByVal rootDir As IO.DirectoryInfo, ByVal entreFilePattern As String, ByVal sortieFilePattern As String, ByVal mode As FindFilesOpComMode) As Task(Of FichierOpComCollection)

            ' Task.Run moves the directory scan off the calling thread. ConfigureAwait(True)
            ' resumes on the captured context, so a UI caller can use the result directly.
            ' Argument errors from InnerLoad are raised when the task is awaited, not when
            ' LoadAsync is called.
            Return Await Task.Run(Function() InnerLoad(rootDir, entreFilePattern, sortieFilePattern, mode, Nothing)).ConfigureAwait(True)

        End Function

        ''' <summary>
        ''' Charge la collection de maniere asynchrone.
        ''' </summary>
        ''' <param name="rootDir"> Répertoire racine devant accueillir les fichiers. </param>
        ''' <param name="entreFilePattern">Renseigne le masque de recherche des fichiers d'entrée des Op'Com.
        ''' <example>La valeur *.mvt donnera tous les fichiers ayant l'extension .mvt.</example></param>
        ''' <param name="sortieFilePattern">Renseigne le masque de recherche des fichiers de sortie des Op'Com.
        ''' <example>La valeur *.mvt donnera tous les fichiers ayant l'extension .mvt.</example></param>
        ''' <param name="mode"> Mode de recherche des fichiers. </param>
        ''' <param name="progress"> Elément permettant de definir les indicateurs de progression. </param>
        ''' <returns> Liste de fichiers. </returns>
        Public Shared Async Function LoadAsync(ByVal rootDir As IO.DirectoryInfo, ByVal entreFilePattern As String, ByVal sortieFilePattern As String, ByVal mode As FindFilesOpComMode, ByVal progress As IProgress(Of ProgressInfo)) As Task(Of FichierOpComCollection)

            ' Progress reports are made from the worker thread started by Task.Run.
            Return Await Task.Run(Function() InnerLoad(rootDir, entreFilePattern, sortieFilePattern, mode, progress)).ConfigureAwait(True)

        End Function

#End Region

#Region "Private"

#End Region

    End Class

End Namespace
