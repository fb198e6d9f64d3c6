Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Objets

    ''' <summary>
    ''' Référentiel divers pour la Facturation. Peut contenir une donnée supplémentaire.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class RefFacturationDivers : Inherits BaseRefDivers _
        : Implements ICopyable(Of RefFacturationDivers)

#Region " Données membres "

        ''' <summary>
        ''' A single instance is shared by every caller of Empty. It is built with the parameterless
        ''' constructor, so its ExtraData is Nothing, not an empty string.
        ''' </summary>
        Private Shared _Empty As New RefFacturationDivers()

        ''' <summary>
        ''' Set only by FillEntityFromDataRow and by deserialization. It is an empty string when the
        ''' column is null, and Nothing on instances built by the constructors.
        ''' </summary>
        Private _ExtraData As String

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe à partir des données stockées
        ''' dans la ligne fournie.
        ''' </summary>
        ''' <param name="dRow">Ligne de données sous la forme d'un <see cref="DataRow"/></param>
        ''' <param name="rowPosition">Position de l'enregistrement au sein de la
        ''' collection d'origine</param>
        ''' <remarks>Ce constructeur est utilisé lors du remplissage des collections de la 
        ''' référence</remarks>
        ''' <seealso cref="RefFacturationDiversCollection.Fill"/>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe à partir des valeurs fournies.
        ''' </summary>
        ''' <remarks>L'objet créé par ce constructeur, n'est pas tout à fait initialisé
        ''' tel qu'il pourrait l'être s'il provenait intégralement de la base de données et
        ''' n'est utilisé que dans le cas où cet objet serait utilisé dans une méthode de
        ''' recherche puis mis en comparaison.</remarks>
        Public Sub New( _
                ByVal codeRef As String, _
                ByVal valRef As String, _
                ByVal libRef As String _
            )

            ' Does not set ExtraData, which stays Nothing on these instances.
            MyBase.New(codeRef, valRef, libRef)
        End Sub

#Region " Sérialisation "

        ''' <summary>
        ''' The runtime calls this constructor by reflection during deserialization, so its
        ''' signature must stay as it is.
        ''' </summary>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' The fast serializer reads fields back in the order they were written. The base data goes
        ''' first and ExtraData last, and InternalDeserializeOwnedData must follow the same order.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData( _
                ByVal writer As SerializationWriter, _
                ByVal context As Object)

            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_ExtraData)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData( _
                ByVal reader As SerializationReader, _
                ByVal context As Object)

            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            ' The base data is read first to mirror the write order. Reading ExtraData before it
            ' would shift every following field.
            MyBase.InternalDeserializeOwnedData(reader, context)

            With (reader)
                _ExtraData = .ReadOptimizedString()
            End With

        End Sub

#End Region

#End Region

#Region " Propriétés d'instance "

        Public Function Copy() As RefFacturationDivers _
            Implements ICopyable(Of RefFacturationDivers).Copy
            Return Me.CopyCore()
        End Function

#Region " Propriétés "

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
                ' Reloads using the (CodeRef, ValRef) pair, so that pair must identify a single
                ' row.
                Return ReadData(Me.CodeRef, Me.ValRef)
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Remplit les propriétés privées de l'objet à partir de la ligne
        ''' de données fournie.
        ''' </summary>
        ''' <param name="dRow">Ligne de données contenant les données à
        ''' charger dans les propriétés de l'objet</param>
        ''' <param name="rowPosition">Position de l'enregistrement dans
        ''' le tableau de données source</param>
        ''' <remarks>Cette méthode est utilisée précédemment à la création des
        ''' collections (méthode Collection.Fill) afin de charger les propriétés 
        ''' privées de l'objet juste avant l'ajout dans la collection</remarks>
        ''' <seealso cref="RefFacturationDiversCollection.Fill"/>
        Protected Overrides Sub FillEntityFromDataRow( _
            ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)

            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' ToString on a DBNull value gives an empty string, so a null code becomes an empty
            ' string instead of raising an error.
            Me.SetCodeRef(dRow("CodeRef").ToString())
            Me.SetValeurRef(dRow("ValRef").ToString())
            Me.SetLibelleRef(dRow("LibRef").ToString())
            ' CInt raises an error on DBNull, so a null Ordre is mapped to 0 explicitly.
            If (Not dRow.IsNull("Ordre")) Then
                Me.SetOrdre(CInt(dRow("Ordre")))
            Else
                Me.SetOrdre(0)
            End If

            ' IsNull raises an error if the column is missing. Every procedure that feeds this
            ' method must therefore return an ExtraData column, even if it is null.
            If (Not dRow.IsNull("ExtraData")) Then
                _ExtraData = dRow("ExtraData").ToString()
            Else
                _ExtraData = String.Empty
            End If

        End Sub

        ''' <summary>
        ''' Récupère le type de l'entité métier tel que présenté à
        ''' l'utilisateur
        ''' </summary>
        ''' <value>Une chaîne de caractères représentant le nom de la
        ''' classe d'objet telle que connue de l'utilisateur</value>
        ''' <remarks>Cette propriété est utilisée par le gestionnaire
        ''' d'exceptions pour personnaliser le message d'erreur en fonction
        ''' du type de l'objet métier en cours d'utilisation</remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                ' User-facing text shown by the exception handler. Changing it changes the error
                ' messages.
                Return "Références diverses (Facturation)"
            End Get
        End Property

#End Region

#Region " Public "

        ''' <summary>
        ''' Récupère la donnée supplémentaire de la référence.
        ''' </summary>
        ''' <value>Une chaîne de caractères contenant la donnée supplémentaire,
        ''' ou une chaîne vide si aucune n'est renseignée.</value>
        Public ReadOnly Property ExtraData() As String
            Get
                Return _ExtraData
            End Get
        End Property

#End Region

#End Region

#Region " Membres statiques "

        ''' <summary>
        ''' Lecture d'une ligne de données pour cet objet
        ''' </summary>
        ''' <returns>An object of type <see cref="DataRow"/>.</returns>
        Private Shared Function ReadData(ByVal codeRef As String, ByVal valRef As String) As DataRow

            Dim _DataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim _CommandType As CommandType = CommandType.StoredProcedure
            Dim _CommandText As String = "dbo.sp_get_REF_DIVERS"
            Dim _Parameters As SqlParameter() = _
                New SqlParameter() _
                    { _
                        New SqlParameter("@CodeRef", codeRef), _
                        New SqlParameter("@ValRef", valRef) _
                    }

            Return _DataWorker.GetDataRow(_CommandType, _CommandText, _Parameters)

        End Function

        ''' <summary>
        ''' Represents an empty instance of <see cref="RefFacturationDivers"/>.
        ''' </summary>
        ''' <value>An empty instance of <see cref="RefFacturationDivers"/>.</value>
        Public Shared ReadOnly Property [Empty]() As RefFacturationDivers
            Get
                Return _Empty
            End Get
        End Property

#End Region

    End Class

End Namespace
