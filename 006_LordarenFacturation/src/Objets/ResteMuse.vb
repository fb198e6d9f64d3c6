Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Objets

    ''' <summary>
    ''' <para>Reste dans Muse.</para>
    ''' </summary>
    <Serializable()> _
    Partial Public NotInheritable Class ResteMuse : Inherits BaseResteMuse _
        : Implements ICopyable(Of ResteMuse)

#Region " Données membres (persistance) "

        ''' <summary>
        ''' Le code du titre Muse associé.
        ''' </summary>
        Private _CdMuseTitre As Integer

#End Region

#Region " Données membres (gestion) "

        ''' <summary>
        ''' Becomes True once a title lookup has run, even if no title was found, so the lookup is
        ''' not repeated. SetCodeMuseTitre resets it.
        ''' </summary>
        Private _Loaded_Titre As Boolean

#End Region

#Region " Données membres (relations) "

        ''' <summary>
        ''' Le titre Muse associé.
        ''' </summary>
        Private _MuseTitre As TitreMuse

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ResteMuse"/> class.
        ''' </summary>
        Private Sub New()
            MyBase.New(GetType(ResteMuse))
        End Sub

        ''' <summary>
        ''' Instancie un objet <see cref="ResteMuse"/> à partir d'une ligne de données et en spécifiant sa position dans le résultat de la requête.
        ''' </summary>
        ''' <param name="dRow">Ligne de données.</param>
        ''' <param name="rowPosition">Position de l'enregistrement dans le résultat de la requête.</param>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(GetType(ResteMuse), dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe à partir d'un objet 
        ''' <see cref="ResteMuseImport"/> fourni. Aucune vérification n'est
        ''' faite, cela revient à recopier les données.
        ''' </summary>
        ''' <param name="resteImport">L'objet <see cref="ResteMuseImport"/>
        ''' généré à partir de la source externe.</param>
        Public Sub New(ByVal resteImport As ResteMuseImport)
            ' VB requires MyBase.New to be the first statement, so the null check can only come
            ' after it.
            MyBase.New(GetType(ResteMuse))
            If (resteImport Is Nothing) Then Throw New ArgumentNullException("resteImport")

            ' Copies the imported values as they are. The title stays unresolved until
            ' DeterminerTitre is called.
            Me.IntegrerResteMuse(resteImport)

        End Sub

#Region " Sérialisation "

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Write order is base data, then the code, the flag and the title.
        ''' InternalDeserializeOwnedData must read them in the same order.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CdMuseTitre)
            writer.Write(_Loaded_Titre)

            ' The title travels with the entity. Together with _Loaded_Titre, a deserialized
            ' instance keeps its title without a new query.
            writer.WriteObject(_MuseTitre)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With (reader)
                _CdMuseTitre = .ReadOptimizedInt32()
                _Loaded_Titre = .ReadBoolean()

                ' DirectCast raises an error if the next object in the stream is not a TitreMuse.
                ' A Nothing value passes through.
                _MuseTitre = DirectCast(.ReadObject(), TitreMuse)
            End With

        End Sub

#End Region

#End Region

#Region " Propriétés d'instance "

        Public Function Copy() As ResteMuse Implements ICopyable(Of ResteMuse).Copy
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
                ' Reloads by primary key. It relies on IdMuseReste having been set from the
                ' IdMuseReste column.
                Return ReadData(Me.IdMuseReste)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Remplit les propriétés privées de l'objet à partir de la ligne de données fournie.
        ''' </summary>
        ''' <param name="dRow">Ligne de données contenant les données à charger dans les propriétés de l'objet.</param>
        ''' <param name="rowPosition">Position de l'enregistrement dans la ligne de données locale (sans importance).</param>
        ''' <remarks>
        ''' Cette méthode est utilisée précédemment à la création des
        ''' collections (méthode Collection.Fill) afin de charger les propriétés 
        ''' privées de l'objet juste avant l'ajout dans la collection
        ''' </remarks>
        Protected Overrides Sub FillEntityFromDataRow( _
            ByVal dRow As System.Data.DataRow, _
            ByVal rowPosition As Integer _
        )

            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' The id is kept as the base primary key, and IdMuseReste reads it back with CInt.
            Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdMuseReste")))
            ' CInt raises an error on DBNull, so CdMuseTitre must be non-null in every result set.
            ' The value 0 means no title.
            _CdMuseTitre = CInt(dRow("CdMuseTitre"))

            ' A null accounting code becomes an empty string through DBNull.ToString.
            Me.InternalCodeComptabilite = dRow("CdComptabilite").ToString()

            ' The local fields are set before the base fill runs, so they are already in place
            ' during that fill.
            MyBase.FillEntityFromDataRow(dRow, rowPosition)

        End Sub

        ''' <summary>
        ''' Les données Muse sont celles de la base ; le niveau de relance, que le chargement ne lit
        ''' pas, est celui que donne <see cref="BaseResteMuse.MuseNiveauRelance"/>.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            Dim pIdMuseReste As New SqlParameter("@IdMuseReste", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(Me.IdMuseReste))}
            Dim qr = Me.ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_MUSE_RESTE",
                                        New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = Me.FillParameter(mode)},
                                        pIdMuseReste,
                                        New SqlParameter("@CdMuseTitre", SqlDbType.Int) With {.Value = Me.FillParameter(_CdMuseTitre)},
                                        New SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3) With {.Value = Me.FillParameter(Me.InternalCodeComptabilite)},
                                        New SqlParameter("@Etablissement", SqlDbType.VarChar, 5) With {.Value = Me.FillParameter(Me.MuseEtablissement)},
                                        New SqlParameter("@Comptabilite", SqlDbType.VarChar, 2) With {.Value = Me.FillParameter(Me.MuseComptabilite)},
                                        New SqlParameter("@Exercice", SqlDbType.VarChar, 4) With {.Value = Me.FillParameter(Me.MuseExercice.Notation4Chiffres)},
                                        New SqlParameter("@CodeJournal", SqlDbType.VarChar, 2) With {.Value = Me.FillParameter(Me.MuseCodeJournal)},
                                        New SqlParameter("@NumBrouillard", SqlDbType.Int) With {.Value = Me.FillParameter(Me.MuseNumeroBrouillard)},
                                        New SqlParameter("@MoisComptable", SqlDbType.VarChar, 2) With {.Value = Me.FillParameter(Me.MuseMoisComptable)},
                                        New SqlParameter("@LibelleEcriture", SqlDbType.VarChar, 50) With {.Value = Me.FillParameter(Me.MuseLibelleEcriture)},
                                        New SqlParameter("@CompteImpute", SqlDbType.VarChar, 10) With {.Value = Me.FillParameter(Me.MuseCompteImpute)},
                                        New SqlParameter("@LibelleCompte", SqlDbType.VarChar, 32) With {.Value = Me.FillParameter(Me.MuseLibelleCompte)},
                                        New SqlParameter("@Lettrage", SqlDbType.VarChar, 20) With {.Value = Me.FillParameter(Me.MuseLettrage)},
                                        New SqlParameter("@NatureTiers", SqlDbType.VarChar, 1) With {.Value = Me.FillParameter(Me.MuseNatureTiers)},
                                        New SqlParameter("@CodeTiers", SqlDbType.VarChar, 15) With {.Value = Me.FillParameter(Me.MuseCodeTiers)},
                                        New SqlParameter("@RaisonSociale", SqlDbType.VarChar, 38) With {.Value = Me.FillParameter(Me.MuseRaisonSociale)},
                                        New SqlParameter("@DtEcriture", SqlDbType.DateTime) With {.Value = Me.FillParameter(Me.MuseDateEcriture)},
                                        New SqlParameter("@Debit", SqlDbType.Decimal) With {.Precision = 15, .Scale = 2, .Value = Me.FillParameter(Me.MuseMontantDebit)},
                                        New SqlParameter("@Credit", SqlDbType.Decimal) With {.Precision = 15, .Scale = 2, .Value = Me.FillParameter(Me.MuseMontantCredit)},
                                        New SqlParameter("@NiveauRelance", SqlDbType.VarChar, 2) With {.Value = Me.FillParameter(Me.MuseNiveauRelance.ToNumberString())},
                                        New SqlParameter("@DtDerniereRelance", SqlDbType.DateTime) With {.Value = Me.FillParameter(Me.MuseDateDerniereRelance)},
                                        New SqlParameter("@CommentaireRelance", SqlDbType.VarChar, 60) With {.Value = Me.FillParameter(Me.MuseCommentaireRelance)},
                                        New SqlParameter("@Observations", SqlDbType.VarChar, 30) With {.Value = Me.FillParameter(Me.MuseObservations)})
            Dim success As Boolean = Me.ProcessEntityWithUpdateResults(qr)
            If success AndAlso mode = ModeInsert AndAlso pIdMuseReste.Value IsNot Nothing AndAlso pIdMuseReste.Value IsNot DBNull.Value Then
                Me.SetObjectDatabasePrimaryKeyValue(CInt(pIdMuseReste.Value))
            End If
            Return success
        End Function

        ''' <summary>
        ''' Récupère l'identification de l'entité métier telle qu'elle doit
        ''' être présentée à l'utilisateur.
        ''' </summary>
        ''' <value>Une chaîne de caractères contenant l'identité de l'objet
        ''' telle qu'elle doit être présentée</value>
        ''' <remarks>Cette propriété est notamment utilisée par le gestionnaire
        ''' d'exceptions pour présenter l'identification de l'objet en cours
        ''' d'utilisation</remarks>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me.IdMuseReste.ToNumberInvariantString()
            End Get
        End Property

        ''' <summary>
        ''' Récupère le type de l'entité métier telle qu'elle doit
        ''' être présentée à l'utilisateur.
        ''' </summary>
        ''' <value>Une chaîne de caractères contenant le type de l'objet
        ''' telle qu'elle doit être présentée</value>
        ''' <remarks>Cette propriété est notamment utilisée par le gestionnaire
        ''' d'exceptions pour présenter le type de l'objet en cours d'utilisation</remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Ligne d'état des restes Muse"
            End Get
        End Property

#End Region

#Region " Public "

        ''' <summary>
        ''' Récupère l'ID du reste Muse.
        ''' </summary>
        ''' <value>Un entier représentant l'ID du reste Muse.</value>
        Public ReadOnly Property IdMuseReste() As Integer
            Get
                Return CInt(Me.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Récupère le code Muse du titre.
        ''' </summary>
        ''' <value>Un entier contenant le code Muse du titre.</value>
        Public ReadOnly Property CodeMuseTitre() As Integer
            Get
                Return _CdMuseTitre
            End Get
        End Property

        ''' <summary>
        ''' Récupère le titre associé.
        ''' </summary>
        ''' <value>Une instance de <see cref="TitreMuse"/>.</value>
        Public ReadOnly Property MuseTitre() As TitreMuse
            Get
                ' The first read can run a database query and can also fill in the accounting from
                ' the title.
                Me.LoadRelatedTitre()
                Return _MuseTitre
            End Get
        End Property

        ''' <summary>
        ''' Détermine si le titre associé est connu.
        ''' </summary>
        ''' <value><strong>True</strong> pour indiquer que le titre a été associé, false dans le cas contraire.</value>
        Public ReadOnly Property HasTitre() As Boolean
            Get
                ' Reading HasTitre triggers the same lazy load as MuseTitre.
                Return Me.MuseTitre IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Récupère le code de la comptabilité associée.
        ''' </summary>
        ''' <value>Une chaîne de caractères.</value>
        Public ReadOnly Property CodeComptabilite() As String
            Get
                ' Returns an empty string, never Nothing, when there is no accounting.
                If (Me.InternalComptabilite IsNot Nothing) Then
                    Return MyBase.InternalComptabilite.IdComptabilite
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Récupère la comptabilité associée.
        ''' </summary>
        ''' <value>Une instance de <see cref="Comptabilite"/>.</value>
        Public ReadOnly Property Comptabilite() As InterServices.Objets.Comptabilite
            Get
                Return MyBase.InternalComptabilite
            End Get
        End Property

        ''' <summary>
        ''' Définit le code Muse du titre associé.
        ''' </summary>
        ''' <param name="cdMuseTitre">Le code Muse MUSE_TITRE.ID_TITRE.</param>
        Friend Sub SetCodeMuseTitre(cdMuseTitre As Integer)

            ' Acts only on a real change. Clearing the title and the flag makes the next read load
            ' the title for the new code.
            If (Not Object.Equals(_CdMuseTitre, cdMuseTitre)) Then
                Me.OnPropertyChanging("CodeMuseTitre", "MuseTitre")
                _CdMuseTitre = cdMuseTitre
                _MuseTitre = Nothing
                _Loaded_Titre = False
                Me.OnPropertyChanged("CodeMuseTitre", "MuseTitre")
            End If

        End Sub


        ''' <summary>
        ''' Resolves the title once per instance. A known code is used first; otherwise a search is
        ''' made with TitreMuse.Load(Me). The id of the title found, or 0 if none, then becomes the
        ''' code.
        ''' </summary>
        Public Sub DeterminerTitre()

            ' With a positive code, LoadRelatedTitre sets _Loaded_Titre even when no title exists,
            ' so the search below is skipped. A negative code goes on to the search.
            If (_CdMuseTitre > 0) Then Me.LoadRelatedTitre()


            If (Not _Loaded_Titre) Then
                Me.OnPropertyChanging("MuseTitre")

                ' Outside this case, a single search is made with the current accounting.
                If (Me.Comptabilite Is Nothing And Me.MuseAnneeTitre = 2013) Then
                    '===> Factures antérieures à 2014 sans comptabilité => Utilisation dans l'ordre de la
                    '     comptabilité "CAB" ou sans comptabilité "CAR". Ceux qui seraient présents dans
                    '     les deux comptabilités et ne seraient pas du CAB seront forcément dans le CAR.

                    InternalCodeComptabilite = "CAB"
                    _MuseTitre = TitreMuse.Load(Me)

                    ' A CAB title is kept only if its CodeTiers equals MuseCodeTiers. Otherwise
                    ' the search is repeated under CAR.
                    If (_MuseTitre Is Nothing OrElse _MuseTitre.CodeTiers <> Me.MuseCodeTiers) Then
                        InternalCodeComptabilite = "CAR"
                        _MuseTitre = TitreMuse.Load(Me)

                        ' A CAR title for another third party is dropped and the accounting is
                        ' cleared. When CAR finds nothing at all, the accounting stays "CAR".
                        If (_MuseTitre IsNot Nothing AndAlso _MuseTitre.CodeTiers <> Me.MuseCodeTiers) Then
                            _MuseTitre = Nothing
                            InternalCodeComptabilite = String.Empty
                        End If
                    End If

                Else

                    _MuseTitre = TitreMuse.Load(Me)
                End If


                ' A title with IdMuseTitre 1542 sets the code to 1542. When nothing is found, the
                ' code becomes 0.
                Dim idMuseTitre As Integer = If(_MuseTitre Is Nothing, 0, _MuseTitre.IdMuseTitre)
                If (Not Object.Equals(_CdMuseTitre, idMuseTitre)) Then
                    Me.OnPropertyChanging("CodeMuseTitre")
                    _CdMuseTitre = idMuseTitre
                    Me.OnPropertyChanged("CodeMuseTitre")
                End If

                ' Marked as resolved even without a title, so later reads of MuseTitre do not
                ' search again.
                _Loaded_Titre = True
                Me.OnPropertyChangedWithKeepDatastate("MuseTitre")

            End If
        End Sub



        ''' <summary>
        ''' Does nothing when the code is 0 or the title has already been loaded.
        ''' </summary>
        Private Sub LoadRelatedTitre()

            If (_CdMuseTitre <> 0 AndAlso Not _Loaded_Titre) Then
                Me.OnPropertyChanging("MuseTitre")
                ' Charger les données
                _MuseTitre = TitreMuse.Load(_CdMuseTitre)
                ' The title's accounting is used only when none is set, so an existing accounting
                ' is never replaced.
                If (_MuseTitre IsNot Nothing And Me.InternalComptabilite Is Nothing) Then
                    MyBase.InternalCodeComptabilite = _MuseTitre.CodeComptabilite
                End If

                _Loaded_Titre = True
                Me.OnPropertyChangedWithKeepDatastate("MuseTitre")
            End If

        End Sub

#End Region

#End Region

#Region " Membres statiques "

        ''' <summary>
        ''' Lecture d'une ligne de données pour cet objet
        ''' </summary>
        ''' <returns>An object of type <see cref="DataRow"/>.</returns>
        Private Shared Function ReadData(ByVal idResteMuse As Integer) As DataRow

            Dim _DataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim _CommandType As CommandType = CommandType.StoredProcedure
            Dim _CommandText As String = "dbo.sp_get_FAC_MUSE_RESTE"
            Dim _Parameters As SqlParameter() = _
                New SqlParameter() _
                    { _
                        New SqlParameter("@IdResteMuse", idResteMuse) _
                    }

            Return _DataWorker.GetDataRow(_CommandType, _CommandText, _Parameters)

        End Function

        ''' <summary>
        ''' Charge une instance de la classe à partir de l'ID du reste Muse fourni.
        ''' </summary>
        ''' <param name="idResteMuse">ID du reste Muse.</param>
        ''' <returns>
        ''' Une instance de la classe, ou <strong>Nothing</strong> si aucune donnée n'a été trouvée.
        ''' </returns>
        Public Shared Function Load(ByVal idResteMuse As Integer) As ResteMuse

            ' Ids of zero or less return Nothing without a database call.
            If (idResteMuse <= 0) Then Return Nothing

            Dim _dRow As DataRow = ReadData(idResteMuse)
            If (_dRow Is Nothing) Then Return Nothing
            ' The row position is 1 because a single row is loaded.
            Return New ResteMuse(_dRow, 1)

        End Function

#End Region

    End Class

End Namespace
