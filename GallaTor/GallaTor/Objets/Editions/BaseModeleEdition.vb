Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Base of the document models (the templates a publipostage is printed from). Each
    ''' application derives its own model with the details it needs (organisation, years...).
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseModeleEdition
        Inherits SerializableObject
        Implements ICapaciteEdition

        Private _CodeModele As Integer
        Private _Titre As String
        Private _HasReedition As Boolean

        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>Model of the documents that <paramref name="capaciteModele"/> prints.</summary>
        Protected Sub New(ByVal capaciteModele As ICapaciteEdition)
            MyBase.New()
            If capaciteModele Is Nothing Then Throw New ArgumentNullException("capaciteModele")
            _CodeModele = capaciteModele.CodeModele
            _Titre = capaciteModele.Titre
            _HasReedition = capaciteModele.HasReedition
        End Sub

        ''' <summary>Deserialization constructor.</summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_CodeModele)
            writer.WriteOptimized(_Titre)
            writer.Write(_HasReedition)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            MyBase.InternalDeserializeOwnedData(reader, context)
            _CodeModele = reader.ReadOptimizedInt32()
            _Titre = reader.ReadOptimizedString()
            _HasReedition = reader.ReadBoolean()
        End Sub

        ''' <summary>Code of the document model.</summary>
        Public ReadOnly Property CodeModele As Integer Implements ICapaciteEdition.CodeModele
            Get
                Return _CodeModele
            End Get
        End Property

        ''' <summary>Title of the document model.</summary>
        Public ReadOnly Property Titre As String Implements ICapaciteEdition.Titre
            Get
                Return _Titre
            End Get
        End Property

        ''' <summary>Whether a printed document of the model can be printed again from the history.</summary>
        Public ReadOnly Property HasReedition As Boolean Implements ICapaciteEdition.HasReedition
            Get
                Return _HasReedition
            End Get
        End Property

    End Class

End Namespace
