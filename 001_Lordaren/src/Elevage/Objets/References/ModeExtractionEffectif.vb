' Represents one extraction-mode reference record, made of an identifier, a label and a comment,
' which can be read from the database, edited, validated and written back through stored
' procedures. Rows become field values in FillEntityFromDataRow, whether they come from Load
' through ReadData or from the base class's reload through ReloadDataRow, which re-reads by the
' current identifier. Saving sends a one-character mode and the three fields to a single action
' procedure and passes the query result to the base class. The identifier can change only while
' the entity is in the Added state, and the fast-serializer overrides must read the fields in the
' same order they write them.
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.References
<Serializable()> _
Public NotInheritable Class ModeExtractionEffectif
    Inherits EdeUpdatableDataEntity
    Implements ICopyable(Of ModeExtractionEffectif)

#Region " Attributs "

    ''' <summary>
    ''' Primary key of the record: it is filled from the row, or through IdModeExtraction, but only
    ''' while the entity is in the Added state.
    ''' </summary>
    Private _IDModeExtraction As String
    Private _LibModeExtraction As String
    Private _Commentaire As String

#End Region

#Region " Structures "

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Private, so rows turn into entities only through the shared Load, which passes position 1
    ''' for the single row returned by ReadData.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, _
                    ByVal rowPosition As Integer)
        MyBase.new(dRow, rowPosition)
    End Sub

    Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
                    ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, _
                                       ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#Region " Copie "

    ''' <summary>
    ''' The owned fields are written after the base data in the order identifier, label, comment.
    ''' InternalDeserializeOwnedData reads them back in that same order, so a new field must be
    ''' appended at the same position in both methods or values land in the wrong fields.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, _
                                                       ByVal context As Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        MyBase.InternalSerializeOwnedData(writer, context)

        With writer
            '->Identification (Clé primaire) de Ref. EFF
            .WriteOptimized(_IDModeExtraction)
            '->Libellé de la source
            .WriteOptimized(_LibModeExtraction)
            '->Commentaire
            .WriteOptimized(_Commentaire)
        End With
    End Sub

    ''' <summary>
    ''' Mirror of InternalSerializeOwnedData: base data first, then three optimized strings read in
    ''' the order identifier, label, comment.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, _
                                                         ByVal context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            '->Identifiant de Ref. Eff.
            _IDModeExtraction = .ReadOptimizedString()
            '->Libellé de la source
            _LibModeExtraction = .ReadOptimizedString()
            '->Commentaire
            _Commentaire = .ReadOptimizedString()
        End With
    End Sub

    ''' <summary>
    ''' DirectCast throws an InvalidCastException if CopyCore returns an object of another type.
    ''' </summary>
    Public Function Copy() As ModeExtractionEffectif Implements ICopyable(Of ModeExtractionEffectif).Copy
        Return DirectCast(CopyCore(), ModeExtractionEffectif)
    End Function

#End Region

#End Region

#Region " Propriétés "

    ''' <summary>
    ''' Retourne le DataRow complémentaire nécessaire à la mise à jour de l'Entité.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
        Get
            ' The reload uses the identifier currently held. If the identifier was changed while
            ' Added, the row is looked up under the new key.
            Return ReadData(IdModeExtraction)
        End Get
    End Property

#End Region

#Region " Méthodes "

    ''' <summary>
    ''' The mode is sent unchanged in a Char(1) parameter, so the stored procedure decides what each
    ''' mode letter does. The outcome is whatever ProcessEntityWithUpdateResults returns for the
    ''' query result.
    ''' </summary>
    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
        Dim qRes As GallaTor.Data.QueryResult
        ' Initialisation des parameters
        Dim pMode As New SqlParameter("@MODE", SqlDbType.Char, 1)
        ' The declared sizes (Char(5), VarChar(50) and VarChar(100)) have to match the procedure's
        ' parameters.
        Dim pID As New SqlParameter("@IDModeExtraction", SqlDbType.Char, 5)
        Dim pLib As New SqlParameter("@LibModeExtraction", SqlDbType.VarChar, 50)
        Dim pComment As New SqlParameter("@Commentaire", SqlDbType.VarChar, 100)

        With pMode
            .Value = FillParameter(mode)
        End With
        With pID
            .Value = FillParameter(IdModeExtraction)
        End With
        With pLib
            .Value = FillParameter(LibelleModeExtraction)
        End With
        With pComment
            .Value = FillParameter(Commentaire)
        End With

        ' Ecriture en BDD via une procédure stockée
        qRes = ExecuteNonQuery(CommandType.StoredProcedure, "ref.Action_EFF_MODEEXTRACTION", _
                               pMode, pID, pLib, pComment)

        ' Traitement du résultat de la requête...
        Return ProcessEntityWithUpdateResults(qRes)
    End Function

#Region " Structures d'Entité "

    ''' <summary>
    ''' DBNull.ToString returns an empty string, so the identifier and label are never Nothing after
    ''' a row is read. Only Commentaire is tested explicitly, and a null comment becomes an empty
    ''' string.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, _
                                                  ByVal rowPosition As Integer)
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

        _IDModeExtraction = dRow("IDModeExtraction").ToString()
        _LibModeExtraction = dRow("LibModeExtraction").ToString()

        _Commentaire = If(Not dRow.IsNull("Commentaire"), dRow("Commentaire").ToString(), String.Empty)
    End Sub

#End Region

#Region " Contrôles métiers "

    ''' <summary>
    ''' Only Nothing is rejected, so an empty identifier or label passes. The first missing field
    ''' shows a warning, sets Validated to False and ends the check, so the label is not checked
    ''' when the identifier is missing.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
        If e Is Nothing Then Throw New ArgumentNullException("e")

        MyBase.OnValidating(e)

        If _IDModeExtraction Is Nothing Then
            GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                            "L'identifiant unique du mode d'extraction d'un effectif est obligatoire !")
            e.Validated = False
            Exit Sub
        End If
        If _LibModeExtraction Is Nothing Then
            GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                            "Le libellé du mode d'extraction d'un effectif est obligatoire !")
            e.Validated = False
            Exit Sub
        End If
    End Sub

#End Region

#Region " Informations d'Entité "

    ''' <summary>
    ''' The raw identifier serves as the entity's business identity.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            Return _IDModeExtraction
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Mode d'extraction d'effectif"
        End Get
    End Property

#End Region

#End Region

#Region " Champs "

    ''' <summary>
    ''' Obtient ou définit l'identifiant unique du Mode d'extraction d'un effectif.
    ''' </summary>
    Public Property IdModeExtraction() As String
        Get
            Return _IDModeExtraction
        End Get
        Set(ByVal value As String)
            ' Outside the Added state, the setter shows a critical message and returns without
            ' throwing, leaving the value unchanged and raising no change events.
            If DataState <> GallaTor.Objets.Core.DataState.Added Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Identifant unique non modifiable", _
                                            "L'identifiant unique <IDModeExtraction> n'est modifiable qu'en statut <Added>.")
                Exit Property
            End If

            ' Object.Equals treats Nothing and Nothing as equal, so setting the same value raises
            ' neither PropertyChanging nor PropertyChanged.
            If Not Object.Equals(_IDModeExtraction, value) Then
                OnPropertyChanging("IdModeExtraction")
                _IDModeExtraction = value
                OnPropertyChanged("IdModeExtraction")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le libellé du Mode d'extraction d'un effectif.
    ''' </summary>
    Public Property LibelleModeExtraction() As String
        Get
            Return _LibModeExtraction
        End Get
        Set(ByVal value As String)
            ' Events fire only on a real change, and they surround the assignment.
            If Not Object.Equals(_LibModeExtraction, value) Then
                OnPropertyChanging("LibelleModeExtraction")
                _LibModeExtraction = value
                OnPropertyChanged("LibelleModeExtraction")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Obtient ou définit le commentaire
    ''' </summary>
    Public Property Commentaire() As String
        Get
            Return _Commentaire
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_Commentaire, value) Then
                OnPropertyChanging("Commentaire")
                _Commentaire = value
                OnPropertyChanged("Commentaire")
            End If
        End Set
    End Property

#End Region

#Region " Méthodes "

#Region " Data "

    ''' <summary>
    ''' Procède à la lecture des données persistantes pour une Entité <c>ModeExtractionEffectif</c> dont les données membres sont renseignées.
    ''' </summary>
    Private Shared Function ReadData(ByVal id As String) As DataRow
        ' Création du Worker d'accès aux données
        Dim itemDataWorker As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()
        ' Obtention du DataRow des données ré-chargées
        Return itemDataWorker.GetDataRow(CommandType.StoredProcedure, "ref.sp_get_EFF_MODEEXTRACTION", _
                                         New SqlParameter("@IDModeExtraction", id))
    End Function

#End Region

#Region " Chargements "
    ''' <summary>
    ''' Returns Nothing when no row exists for the identifier.
    ''' </summary>
    Public Shared Function Load(ByVal id As String) As ModeExtractionEffectif

        Dim dRow As DataRow = ReadData(id)

        If dRow IsNot Nothing Then
            Return New ModeExtractionEffectif(dRow, 1)
        Else
            Return Nothing
        End If

    End Function
#End Region

#End Region

End Class


End Namespace
