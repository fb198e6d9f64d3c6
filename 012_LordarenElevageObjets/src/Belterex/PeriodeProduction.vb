#Region " Imports "

Imports Lordaren.Belterex.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer
Imports System.Runtime.Serialization

#End Region

Namespace Belterex
''' <summary>
''' Représente une période de production d'un cheptel.
''' </summary>
<Serializable()> _
Public NotInheritable Class PeriodeProduction
    Inherits DataEntity
    Implements ICopyable(Of PeriodeProduction)

#Region "Variables membres propres à cette classe"

    ''' <summary>
    ''' Identifiant national du cheptel.
    ''' </summary>
    Private _NumeroCheptel As IdentifiantCheptel

    ''' <summary>
    ''' Espèce conduite.
    ''' </summary>
    Private _Espece As String

    ''' <summary>
    ''' Lib de l'espèce conduite.
    ''' </summary>
    Private _LibEspece As String

    ''' <summary>
    ''' Date de début de la période de production.
    ''' </summary>
    Private _DtDebPr As Date

    ''' <summary>
    ''' Date de fin de la période de production (vaut 'Date.MinValue' si la période est active).
    ''' </summary>
    Private _DtFinPr As Date

#End Region

#Region "Variables membres relous"

    ''' <summary>
    ''' Dictionnaire des espèces conduites.
    ''' </summary>
    Private Shared _DicEspece As RefSigDiversDictionary

#End Region

#Region " Constructeur "

    ''' <summary>
    ''' Private: instances come only from the row and deserialization paths.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, _
                    ByVal rowPosition As Integer)

        MyBase.New(dRow, _
                   rowPosition)

    End Sub

    Private Sub New(ByVal info As SerializationInfo, _
                    ByVal context As StreamingContext)

        MyBase.New(info, _
                   context)

    End Sub

#End Region

#Region "Fonctions de sérialisation"

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
                                       ByVal context As StreamingContext)

        MyBase.GetObjectData(info, _
                             context)

    End Sub

    ''' <summary>
    ''' Sérialise les données internes de cet objet.
    ''' </summary>
    ''' <param name="writer">Objet SerializationWriter utilisé pour la sérialisation.</param>
    ''' <param name="context">Objet, éventuellement Nothing, pouvant servir à stocker des informations relatives au contexte.</param>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, _
                                                       ByVal context As Object)

        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        'Sérialisation des données de la classe mère.
        MyBase.InternalSerializeOwnedData(writer, _
                                          context)

        'Sérialisation des données de cette classe.
        With writer

            ' The identifier is not a primitive, so it goes through WriteObject. The order here
            ' must match the reads below.
            .WriteObject(Me._NumeroCheptel)
            .WriteOptimized(Me._Espece)
            .WriteOptimized(Me._LibEspece)
            ' An active period is written with Date.MinValue, so EstActif gives the same answer
            ' after deserialization.
            .WriteOptimized(Me._DtDebPr)
            .WriteOptimized(Me._DtFinPr)

        End With

    End Sub

    ''' <summary>
    ''' Désérialise les données internes de cet objet.
    ''' </summary>
    ''' <param name="reader">Objet SerializationReader utilisé pour la désérialisation.</param>
    ''' <param name="context">Objet, éventuellement Nothing, pouvant servir à stocker des informations relatives au contexte.</param>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, _
                                                         ByVal context As Object)

        If (reader Is Nothing) Then
            Throw New ArgumentNullException("reader")
        End If

        'Désérialisation des données de la classe mère.
        MyBase.InternalDeserializeOwnedData(reader, _
                                            context)

        'Désérialisation des données de cette classe.
        With reader

            ' DirectCast throws if the stream holds another type at this position, which happens
            ' when the write order changes.
            Me._NumeroCheptel = DirectCast(.ReadObject, IdentifiantCheptel)
            Me._Espece = .ReadOptimizedString
            Me._LibEspece = .ReadOptimizedString
            Me._DtDebPr = .ReadOptimizedDateTime
            Me._DtFinPr = .ReadOptimizedDateTime

        End With

    End Sub

#End Region

#Region "ICopyable"

    Public Shadows Function Copy() As PeriodeProduction Implements ICopyable(Of PeriodeProduction).Copy

        Return DirectCast(Me.CopyCore(), PeriodeProduction)

    End Function

#End Region

#Region "GUI Data Members"

    '''<summary>Propriété get-only surchargée.</summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String

        Get
            ' ToShortDateString follows the current culture, so this label can differ between
            ' machines.
            Return (Me._NumeroCheptel.ToString & " (" & Me._DtDebPr.ToShortDateString & ")")
        End Get

    End Property

    '''<summary>Propriété get-only surchargée.</summary>
    Public Overrides ReadOnly Property TypeEntiteMetier() As String

        Get
            'Pas de pluralisation possible, c'est identique.
            Return ("Période de production d'un cheptel")
        End Get

    End Property

#End Region

#Region "Méthodes"

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, _
                                                  ByVal rowPosition As Integer)

        If (dRow Is Nothing) Then
            Throw New ArgumentNullException("dRow")
        End If

        ' A DBNull country code or number becomes an empty string in the identifier.
        Me._NumeroCheptel = New IdentifiantCheptel(dRow.Item("CpCheptel").ToString, _
                                                   dRow.Item("Cheptel").ToString)
        Me._Espece = dRow.Item("Espece").ToString
        ' The species must be present in the COESPE reference dictionary. The first row filled
        ' triggers that dictionary's load.
        Me._LibEspece = PeriodeProduction.EspeceDictionary.Item(Me._Espece).LibParam
        ' The start date must be non-null; CDate on DBNull throws.
        Me._DtDebPr = CDate(dRow.Item("TDDebPr"))
        ' A null end date is stored as Date.MinValue, the marker of an active period.
        Me._DtFinPr = If((Not dRow.IsNull("TDFinPr")), CDate(dRow.Item("TDFinPr")), Date.MinValue)

    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow As DataRow

        Get
            ' Reload is not supported. The Return exists only because the compiler cannot see that
            ' the call above throws.
            Me.ThrowNoReloadSupportException()
            Return (Nothing)
        End Get

    End Property

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Numéro de cheptel de cette période (type 'IdentifiantCheptel').
    ''' </summary>
    Public ReadOnly Property NumeroCheptel As IdentifiantCheptel

        Get
            Return (Me._NumeroCheptel)
        End Get

    End Property

    ''' <summary>
    ''' Espèce conduite (lors de cette période).
    ''' </summary>
    Public ReadOnly Property Espece As String

        Get
            Return (Me._Espece)
        End Get

    End Property

    ''' <summary>
    ''' Libelle de l'espèce conduite (lors de cette période).
    ''' </summary>
    Public ReadOnly Property LibelleEspece As String

        Get
            Return (Me._LibEspece)
        End Get

    End Property

    ''' <summary>
    ''' Date de début de la période de production.
    ''' </summary>
    Public ReadOnly Property DateDebutProduction As Date

        Get
            Return (Me._DtDebPr)
        End Get

    End Property

    ''' <summary>
    ''' Date de fin de la période de production (vaut "Date.MinValue" si la période est encore active).
    ''' </summary>
    Public ReadOnly Property DateFinProduction As Date

        Get
            Return (Me._DtFinPr)
        End Get

    End Property

    ''' <summary>
    ''' Indique si la période de production est active.
    ''' </summary>
    Public ReadOnly Property EstActif As Boolean

        Get
            ' Active exactly when no end date exists; an end date in the future still makes the
            ' period inactive.
            Return (Me._DtFinPr = Date.MinValue)
        End Get

    End Property

    ''' <summary>
    ''' Cheptel concerné par la période de production.
    ''' </summary>
    Public ReadOnly Property Cheptel() As Cheptel

        Get
            ' Cheptel.Load runs again on every access; the result is not kept.
            Return (Lordaren.Elevage.Objets.Belterex.Cheptel.Load(Me._NumeroCheptel))
        End Get

    End Property

    ''' <summary>
    ''' Dictionnaire des espèces et modes de production conduits.
    ''' </summary>
    ''' <remarks>NB : le dictionnaire est mis à jour à la première demande de consultation via cette propriété.</remarks>
    Public Shared ReadOnly Property EspeceDictionary As RefSigDiversDictionary

        Get
            ' Cached after the first load until ResetReferences clears it.
            If (PeriodeProduction._DicEspece Is Nothing) Then PeriodeProduction._DicEspece = RefSigDiversDictionary.Load("COESPE")
            Return (PeriodeProduction._DicEspece)
        End Get

    End Property

    ''' <summary>
    ''' Permet de remettre à zéro les tables de références en mémoire.
    ''' </summary>
    Public Shared Sub ResetReferences()

        ' The next access to EspeceDictionary reloads it. Instances already filled keep the
        ' species label they copied.
        PeriodeProduction._DicEspece = Nothing

    End Sub
#End Region

End Class
End Namespace
