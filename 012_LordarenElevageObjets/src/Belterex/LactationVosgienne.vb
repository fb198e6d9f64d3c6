Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security
Imports System.Security.Permissions
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data.SqlServer

Namespace Belterex

    ''' <summary>
    ''' Création : 27/03/2006
    ''' Modification : 30/05/2016 Ajout des propriétés numéro db
    ''' 
    ''' Objet représentant la lactation d'un bovin de race vosgienne
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    <Serializable()>
    Public NotInheritable Class LactationVosgienne
        Inherits BaseLactation
        Implements ICopyable(Of LactationVosgienne)

#Region " Champ privé "

        ''' <summary>
        ''' Reset to False by every fill, including a reload. It is serialized with the object, so a
        ''' copy carries the same value.
        ''' </summary>
        Private _Loaded_ObservationLaitiere As Boolean
        ''' <summary>
        ''' This field is what Observations returns and what deserialization restores.
        ''' </summary>
        Private _Observations As ObservationLaitiereCollection

#End Region
#Region " Constructeurs "

        ''' <summary>
        ''' Private: instances are built only by Load or by the collection's Fill. Load passes a row
        ''' position of 1 for its single row.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        '----------------------------------------------------------------------
        ' Constructeur requis pour la désérialisation
        '----------------------------------------------------------------------
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The base restores the shared lactation fields. The two fields of this class are
            ' restored by InternalDeserializeOwnedData.
            MyBase.New(info, context)
        End Sub

        '----------------------------------------------------------------------
        ' Code de sérialisation
        '----------------------------------------------------------------------
        <SecurityCritical()>
        <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' This class adds nothing here; its own fields travel through
            ' InternalSerializeOwnedData.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region
        ' SERIALISATION
#Region " Sérialisation "

        '----------------------------------------------------------------------
        ' Implémentation de la sérialisation (ajouter les champs non gérés ici).
        '----------------------------------------------------------------------
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            ' Base data goes first, then the flag, then the observations.
            ' InternalDeserializeOwnedData reads them back in exactly this order, so both methods
            ' must change together.
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.Write(_Loaded_ObservationLaitiere)
            ' Observations returns the field directly, so writing it here performs no database
            ' read.
            writer.WriteObject(Observations)
        End Sub

        '----------------------------------------------------------------------
        ' Implémentation de la désérialisation (ajouter les champs non gérés ici)
        '----------------------------------------------------------------------
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            ' Base data is read first, mirroring the write order.
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _Loaded_ObservationLaitiere = .ReadBoolean
                ' DirectCast throws InvalidCastException if the stream holds another type at this
                ' position.
                _Observations = DirectCast(.ReadObject, ObservationLaitiereCollection)
            End With
        End Sub

#End Region
        'DUPLICATION
#Region " Duplication "

        '----------------------------------------------------------------------
        ' Copy doit être redéfinie pour retourner le type de l'objet en cours de copie.
        '----------------------------------------------------------------------
        Public Shadows Function Copy() As LactationVosgienne Implements ICopyable(Of LactationVosgienne).Copy
            ' CopyCore builds the copy; the cast gives callers a LactationVosgienne without
            ' casting it themselves.
            Return DirectCast(MyBase.CopyCore(), LactationVosgienne)
        End Function

#End Region
        'PROPRIETES SUR L'OBJET METIER CHARGE

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                ' This text differs from the one in Lactation, so the two kinds of lactation can
                ' be told apart.
                Return "Lactation d'un bovin (Race vosgienne)"
            End Get
        End Property

        'RECHARGEMENT

        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                ' Re-reads through the breed's own procedure, by animal and lactation number.
                ' Nothing comes back if the row no longer exists.
                Return LactationVosgienne.ReadData(Me.NumeroAnimal, Me.NumLactation)
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            MyBase.FillEntityFromDataRow(dRow, rowPosition)
            ' The flag is cleared after every fill, so it never survives a reload.
            Me._Loaded_ObservationLaitiere = False
        End Sub

        ' AUTRES PROPRIETES

        Public ReadOnly Property Observations As ObservationLaitiereCollection
            Get
                Return Me._Observations
            End Get
        End Property

#Region " Constructeurs Shared "
        ' CHARGEMENT UNITAIRE
        '--------------------------------------------------------------------

        Private Shared Function ReadData(ByVal bovin As IdentifiantBovin,
                         ByVal numLactation As Byte) As DataRow

            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")

            ' This is the breed-specific procedure. A Nothing row is how Load detects a lactation
            ' that does not exist. The number is a Byte, so only 0 to 255 can be requested.
            Return BelterexDataWorker.NewInstance.GetDataRow(
            System.Data.CommandType.StoredProcedure,
            "belterex.sp_get_RVG_LACT ",
            New SqlParameter("@Pays", bovin.CodePays),
            New SqlParameter("@Bovin", bovin.NumeroNational),
            New SqlParameter("@NuLact", numLactation))

        End Function

        ''' <summary>
        ''' PERMET :
        ''' - De charger l'objet métier Lactation associé à un bovin puis à un numéro de Lactation .
        ''' - De vérifier son existence (si le retour est Nothing)
        ''' 
        ''' Deux signatures à disposition : 
        ''' a) bov, numLactation
        ''' b) bovin, numLactation
        ''' 
        ''' a) Cette signature est utilisable si l'on dispose d'une instance valide de BaseBovin 
        ''' b) Cette signature est utilisable dans tous les cas pour typer correctement le bovin
        ''' </summary>
        ''' <param name="bov">Bovin</param>
        ''' <param name="numLactation">Numero de la Lactation</param>
        ''' <returns>Une Lactation si celle-ci existe, sinon NOTHING</returns>
        ''' <remarks></remarks>
        Public Shared Shadows Function Load(ByVal bov As BaseBovin,
                         ByVal numLactation As Byte) As LactationVosgienne

            If (bov Is Nothing) Then Throw New ArgumentNullException("bov")
            ' The null check above reports the caller's own parameter name before delegating with
            ' the animal's identifier.
            Return Load(bov.Numero, numLactation)

        End Function

        ''' <summary>
        ''' Voir commentaires associés à la fonction du même nom
        ''' </summary>
        ''' <param name="bovin">Identifiant du bovin</param>
        ''' <param name="numLactation">Numero de la Lactation</param>
        ''' <returns>Une Lactation si celle-ci existe, sinon NOTHING</returns>
        ''' <remarks></remarks>
        Public Shared Shadows Function Load(ByVal bovin As IdentifiantBovin,
                         ByVal numLactation As Byte) As LactationVosgienne

            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")
            'On lit les données
            Dim dRow As DataRow = ReadData(bovin, numLactation)

            'Si la requête de chargement est conclusive
            If (dRow IsNot Nothing) Then
                ' Row position 1 is passed for this single-row load.
                Return New LactationVosgienne(dRow, 1)
            Else
                ' Nothing here means no such lactation; no exception is raised.
                Return Nothing
            End If

        End Function

#End Region

    End Class

#Region " Collection d'objet métier "

    '----------------------------------------------------------------------
    ' Collection d'objets de type LactationVosgienne
    ' Vous ne devriez pas avoir à changer le code de cette classe.
    '----------------------------------------------------------------------

    <Serializable()>
    Public NotInheritable Class LactationVosgienneCollection
        Inherits BaseDataEntityCollection(Of LactationVosgienne)

#Region " Constructeur "

        Private Sub New()
        End Sub

        '----------------------------------------------------------------------
        ' Constructeur requis pour la désérialisation
        '----------------------------------------------------------------------
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        '----------------------------------------------------------------------
        ' Code de sérialisation
        '----------------------------------------------------------------------
        <SecurityCritical()>
        <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Constructeur "

        Public Shared Shadows Function NewInstance() As LactationVosgienneCollection
            Return New LactationVosgienneCollection
        End Function

        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of LactationVosgienne)) As LactationVosgienneCollection
            Dim col As LactationVosgienneCollection = LactationVosgienneCollection.NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

#Region " Chargement "

        ''' <summary>
        ''' Takes a BovinVosgienne, not a BaseBovin, so these object overloads accept only animals
        ''' of this breed. The IdentifiantBovin overloads accept any identifier.
        ''' </summary>
        Public Shared Shadows Function Load(ByVal bov As BovinVosgienne) As LactationVosgienneCollection
            If (bov Is Nothing) Then Throw New ArgumentNullException("bov")
            ' No progress handler is wired for this overload.
            Return LactationVosgienneCollection.InternalLoad(bov.Numero, Nothing)
        End Function

        Public Shared Shadows Function Load(ByVal bov As BovinVosgienne,
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As LactationVosgienneCollection
            If (bov Is Nothing) Then Throw New ArgumentNullException("bov")
            Return LactationVosgienneCollection.InternalLoad(bov.Numero, handler)
        End Function

        Public Shared Shadows Function Load(ByVal bovin As IdentifiantBovin) As LactationVosgienneCollection
            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")
            Return LactationVosgienneCollection.InternalLoad(bovin, Nothing)
        End Function

        Public Shared Shadows Function Load(ByVal bovin As IdentifiantBovin,
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As LactationVosgienneCollection
            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")
            Return LactationVosgienneCollection.InternalLoad(bovin, handler)
        End Function

        '----------------------------------------------------------------------
        ' Fonction privée de chargement
        '   - Créé l'objet métier (LactationVosgienneCollection)
        '   - Lit les données par appel à la procédure stockée
        '   - Remplit la collection par appel à la méthode Fill
        '   - Câble la progression
        '   - Retourne la collection
        '----------------------------------------------------------------------
        Private Shared Function InternalLoad(ByVal bovin As IdentifiantBovin,
                                 ByVal handler As EventHandler(Of DataProcessingEventArgs)) As LactationVosgienneCollection

            ' The same worker is wired for progress and runs the query, so events raised by this
            ' read reach the handler.
            Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim col As LactationVosgienneCollection = LactationVosgienneCollection.NewInstance
            ' Wired before the query so that progress during the read is reported. The handler may
            ' be Nothing.
            BaseDataEntityCollection(Of LactationVosgienne).ConnectDataProcessingEvents(col, worker, handler)
            Dim dt As DataTable = worker.GetDataTable(handler,
                                                  System.Data.CommandType.StoredProcedure,
                                                  "belterex.sp_getcol_RVG_LACT",
                                                  New SqlParameter("@Pays", bovin.CodePays),
                                                  New SqlParameter("@Bovin", bovin.NumeroNational))

            ' The method then returns Nothing rather than an empty collection, so callers must
            ' test for Nothing.
            If (dt Is Nothing) Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If

            ' The events are unhooked on both branches before returning.
            BaseDataEntityCollection(Of LactationVosgienne).DisconnectDataProcessingEvents(col, worker, handler)

            Return col

        End Function

#End Region

    End Class

#End Region

End Namespace
