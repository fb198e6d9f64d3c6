' Carries five row-level bookkeeping values taken from the DCRE, DMAJ, COOC, COSI and COSU
' columns: two dates, two codes and a Boolean flag. FillEntityFromDataRow copies them from the
' row. InternalSerializeOwnedData and InternalDeserializeOwnedData move them in one fixed order
' after the base data. The read-only properties with the Sig suffix return them unchanged.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer

Namespace Belterex
<System.SerializableAttribute()>
Public MustInherit Class BaseObjetSig
    Inherits DataEntity
#Region " Attributes "
    Private _DtCreation As Date, _DtMiseAJour As Date
    Private _CodeOrganismeCollecteur As String, _CodeSite As String
    Private _CodeSuppression As Boolean
#End Region
#Region " Constructors "
    Protected Sub New(ByVal dRow As DataRow, rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

#End Region
#Region " Serialization members "
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
    <System.Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>Serializes owned data to the specified writer.</summary>
    ''' <param name="writer">The <see cref="SerializationWriter" /> used to write data.</param>
    ''' <param name="context">Caller-defined context data - should be forwarded to members and sub-objects.</param>
    ''' <exception cref="ArgumentNullException">writer is <c>null</c>.</exception>
    Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
        ' The guard comes before the base call, so a null writer fails before anything is written.
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)
        ' The order of these five writes must match the five reads in InternalDeserializeOwnedData
        ' exactly, with base data first on both sides.
        writer.WriteOptimized(Me._DtCreation)
        writer.WriteOptimized(Me._DtMiseAJour)
        writer.WriteOptimized(Me._CodeOrganismeCollecteur)
        writer.WriteOptimized(Me._CodeSite)
        ' The Boolean uses plain Write and is paired with ReadBoolean on the read side.
        writer.Write(Me._CodeSuppression)
    End Sub

    ''' <summary>Deserializes owned data with the specified reader.</summary>
    ''' <param name="reader">The <see cref="SerializationReader" /> used to read data.</param>
    ''' <param name="context">Caller-defined context data - should be forwarded to members and sub-objects.</param>
    ''' <exception cref="ArgumentNullException">reader is <c>null</c>.</exception>
    Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            Me._DtCreation = .ReadOptimizedDateTime
            Me._DtMiseAJour = .ReadOptimizedDateTime
            Me._CodeOrganismeCollecteur = .ReadOptimizedString
            Me._CodeSite = .ReadOptimizedString
            Me._CodeSuppression = .ReadBoolean
        End With
    End Sub
#End Region
#Region " Public Properties "
#End Region
#Region " Overrides "
    Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

        ' There is no null handling here. The two date columns and COSU must hold values, because
        ' CType and CBool throw InvalidCastException on DBNull, while the two code columns turn
        ' DBNull into an empty string through ToString.
        Me._DtCreation = CType(dRow("DCRE"), Date)
        Me._DtMiseAJour = CType(dRow("DMAJ"), Date)
        Me._CodeOrganismeCollecteur = dRow("COOC").ToString
        Me._CodeSite = dRow("COSI").ToString
        ' CBool accepts a Boolean, a number where 0 gives False and any other value True, or text
        ' that converts to either.
        Me._CodeSuppression = CBool(dRow("COSU"))
    End Sub

#End Region
#Region " Properties "
    Public ReadOnly Property DateCreationSig As Date
        Get
            Return Me._DtCreation
        End Get
    End Property
    Public ReadOnly Property DateMiseAJourSig As Date
        Get
            Return Me._DtMiseAJour
        End Get
    End Property
    Public ReadOnly Property CodeOrganismeCollecteurSig As String
        Get
            Return Me._CodeOrganismeCollecteur
        End Get
    End Property
    Public ReadOnly Property CodeSiteSig As String
        Get
            Return Me._CodeSite
        End Get
    End Property
    Public ReadOnly Property CodeSuppressionSig As Boolean
        Get
            Return Me._CodeSuppression
        End Get
    End Property
#End Region
End Class
End Namespace
