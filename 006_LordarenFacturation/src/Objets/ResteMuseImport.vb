Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core

Namespace Objets

    ''' <summary>
    ''' Reste dans Muse importé.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class ResteMuseImport : Inherits BaseResteMuse _
        : Implements ICopyable(Of ResteMuseImport)

#Region " Constructeurs "

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe
        ''' </summary>
        Private Sub New()
            ' Private so that instances come only from the base's row-based loading.
            MyBase.New(GetType(ResteMuseImport))
        End Sub

        ''' <summary>
        ''' Instancie un objet <see cref="ResteMuseImport"/> à partir d'une ligne de données 
        ''' et en spécifiant sa position dans le résultat de la requête.
        ''' </summary>
        ''' <param name="dRow">Ligne de données.</param>
        ''' <param name="rowPosition">Position de l'enregistrement dans le résultat de la requête.</param>
        ''' <remarks>Si aucune entité n'a été chargée, cela
        ''' correspond aux valeurs par défaut.
        ''' </remarks>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(GetType(ResteMuseImport), dRow, rowPosition)
        End Sub

#Region " Serialization "

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#End Region

#Region " Propriétés d'instance "

        Public Function Copy() As ResteMuseImport Implements ICopyable(Of ResteMuseImport).Copy
            Return Me.CopyCore()
        End Function

#Region " Privées (surcharge) "

        ''' <summary>
        ''' Récupère l'élément de donnée chargé depuis la base de données SQL Server
        ''' </summary>
        ''' <value>
        ''' Un objet <see cref="DataRow"/> correspondant à la ligne de données
        ''' chargée depuis la base de données SQL Server, ou <strong>Nothing</strong>
        ''' si aucun élément de donnée n'a été chargé depuis la base de données.
        ''' </value>
        ''' <remarks>Cette propriété contient l'élément de donnée tel que chargé 
        ''' initialement et peut être utilisée pour la comparaison avec celui en cours 
        ''' d'utilisation, notamment pour la mise à jour ou l'annulation de modifications</remarks>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Imported rows have no table to reload from, so reloading always raises an error.
                ' The Return is reached only if the base method returns normally.
                MyBase.ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                ' Imported rows cannot be saved. They are turned into ResteMuse, through its
                ' constructor, before anything is persisted.
                MyBase.ThrowNoSaveToDatabaseSupportException()
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Remplit les propriétés privées de l'objet à partir de la ligne de données fournie et
        ''' modifie son état pour qu'il soit synchronisé avec la ligne de données.
        ''' </summary>
        ''' <param name="dRow">Ligne de données contenant les données à charger dans les propriétés de l'objet.</param>
        ''' <param name="rowPosition">Position de l'enregistrement dans la ligne de données locale.</param>
        ''' <remarks>Cette méthode est utilisée précédemment à la création des
        ''' collections (méthode Collection.Fill) afin de charger les propriétés 
        ''' privées de l'objet juste avant l'ajout dans la collection</remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            ' Adds nothing to the base. Unlike ResteMuse, it sets no primary key and no title
            ' code.
            MyBase.FillEntityFromDataRow(dRow, rowPosition)

        End Sub

        ''' <summary>
        ''' La sauvegarde pour cette classe n'est pas supportée, le comportement sera le même
        ''' à partir d'une ligne de données ou à partir d'un nouvel objet.
        ''' </summary>
        ''' <param name="mode">Chaîne de caractères indiquant le mode
        ''' utilisé, aide le programmeur à tracer les opérations en base.</param>
        ''' <remarks>Cette méthode lève systématiquement une exception indiquant
        ''' que la sauvegarde n'est pas supportée.</remarks>
        Protected Overrides Function InternalSaveEntityToDatabase(mode As String) As Boolean

            ' Raises an error here as well, so a save fails even on a path that does not read
            ' UpdateDataWorker.
            MyBase.ThrowNoSaveToDatabaseSupportException()
            Return False

        End Function


#End Region

#Region " Publiques "

        ''' <summary>
        ''' Récupère l'identité de l'entité métier
        ''' </summary>
        ''' <value>Une chaîne de caractères représentant l'identité
        ''' de l'entité métier telle qu'elle doit être présentée à
        ''' l'utilisateur</value>
        ''' <remarks>Cette propriété est généralement utilisée par le gestionnaire
        ''' d'exceptions afin de personnaliser le libellé du message d'erreur
        ''' présenté à l'utilisateur</remarks>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' With no primary key, identity is built from these two fields. For example,
                ' MuseLettrage "X" and MuseNumeroBrouillard 12 give "X (12)".
                Return "{0} ({1})".ToFormatInvariant(Me.MuseLettrage, Me.MuseNumeroBrouillard)
            End Get
        End Property

        ''' <summary>
        ''' Récupère le type de l'entité métier telle qu'il doit être présentée
        ''' à l'utilisateur
        ''' </summary>
        ''' <value>Une chaîne de caractères représentant le type
        ''' de l'entité métier telle qu'elle doit être présentée à
        ''' l'utilisateur</value>
        ''' <remarks>Cette propriété est généralement utilisée par le gestionnaire
        ''' d'exceptions afin de personnaliser le libellé du message d'erreur
        ''' présenté à l'utilisateur</remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                ' User-facing text shown by the exception handler. Changing it changes the error
                ' messages.
                Return "Ligne Reste Muse (Import)"
            End Get
        End Property

#End Region

#End Region

    End Class

End Namespace
