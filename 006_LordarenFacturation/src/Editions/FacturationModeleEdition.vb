' Edition model for invoicing that carries a document type, an organisation code and a year
' collection alongside the base model data, exposed through IFacturationCapaciteEdition. The
' public constructor copies the three values from another capability. The owned-data overrides
' write them after the base data and read them back in the same order.
Option Explicit On
Option Infer Off
Imports System.Runtime.Serialization
Namespace Editions
''' <summary>
''' Définit un modèle standard d'édition propre à la facturation.
''' </summary>
''' <remarks>La classe "ModeleEdition" est seralizable.</remarks>
<Serializable()> Public NotInheritable Class FacturationModeleEdition
    Inherits GallaTor.Objets.Editions.BaseModeleEdition
    Implements Lordaren.Facturation.Editions.IFacturationCapaciteEdition

#Region " Eléments propres à la capacité d'édition "
    ''' <summary>
    ''' Capability values, copied from the source capability or restored from the serialized stream.
    ''' </summary>
    Private _TypeDocument As Lordaren.Facturation.Editions.TypeDocEdit
    Private _CodeOrganisme As String
    Private _Annees As GallaTor.Objets.References.AnneeCollection
#End Region

#Region " Constructeurs "
    ''' <summary>
    ''' Constructeur
    ''' </summary>
    ''' <param name="capaciteModele"></param>
    Public Sub New(ByVal capaciteModele As Lordaren.Facturation.Editions.IFacturationCapaciteEdition)
        MyBase.New(capaciteModele)
        ' A null capability throws ArgumentNullException; otherwise the three values are read
        ' through the interface.
        If (capaciteModele Is Nothing) Then
            Throw New ArgumentNullException("capaciteModele")
        End If

        With capaciteModele
            _TypeDocument = .TypeDocument
            _CodeOrganisme = .CodeOrganisme
            _Annees = .Annees
        End With
    End Sub

    ' N'est utilisé que pour la désérialisation
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Deserialization constructor that hands the stream to the base model.
        MyBase.New(info, context)
    End Sub
#End Region

#Region " Sérialisation "
    ' N'est utilisé que pour la sérialisation
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        ' Base data is written first; the three fields follow as an optimized Int32 for the enum,
        ' an optimized string and an object.
        MyBase.InternalSerializeOwnedData(writer, context)

        With writer
            .WriteOptimized(CInt(_TypeDocument))
            .WriteOptimized(_CodeOrganisme)
            .WriteObject(_Annees)
        End With
    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
        If (reader Is Nothing) Then
            Throw New ArgumentNullException("reader")
        End If

        ' Reads must mirror InternalSerializeOwnedData: base data first, then type, organisation
        ' code and years in that order, or the values shift.
        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            ' The stored Int32 is cast back to TypeDocEdit.
            _TypeDocument = CType(.ReadOptimizedInt32, Lordaren.Facturation.Editions.TypeDocEdit)
            _CodeOrganisme = .ReadOptimizedString
            _Annees = DirectCast(.ReadObject, GallaTor.Objets.References.AnneeCollection)
        End With
    End Sub
#End Region

#Region " IEditionMetierCapacite "
    ''' <summary>
    ''' Read-only accessors; the values change only through the constructor or deserialization.
    ''' </summary>
    Public ReadOnly Property TypeDocument() As TypeDocEdit Implements IFacturationCapaciteEdition.TypeDocument
        Get
            Return _TypeDocument
        End Get
    End Property

    Public ReadOnly Property CodeOrganisme() As String Implements IFacturationCapaciteEdition.CodeOrganisme
        Get
            Return _CodeOrganisme
        End Get
    End Property

    Public ReadOnly Property Annees() As GallaTor.Objets.References.AnneeCollection Implements IFacturationCapaciteEdition.Annees
        Get
            Return _Annees
        End Get
    End Property
#End Region

End Class
End Namespace
