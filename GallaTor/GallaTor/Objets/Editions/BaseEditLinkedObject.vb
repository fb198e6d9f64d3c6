Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' The object a document of the history was printed for (an invoice, an order, a herd...):
    ''' its identifier and its type, an application value (0 for no object).
    ''' </summary>
    <Serializable()>
    Public MustInherit Class BaseEditLinkedObject
        Inherits SerializableObject

        Private _Id As Integer
        Private _TypeObjet As Integer

        Protected Sub New(ByVal id As Integer, ByVal typeObjet As Integer)
            MyBase.New()
            _Id = id
            _TypeObjet = typeObjet
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_Id)
            writer.WriteOptimized(_TypeObjet)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            MyBase.InternalDeserializeOwnedData(reader, context)
            _Id = reader.ReadOptimizedInt32()
            _TypeObjet = reader.ReadOptimizedInt32()
        End Sub

        ''' <summary>Identifier of the linked object.</summary>
        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property

        ''' <summary>Type of the linked object.</summary>
        Public Property TypeObjet As Integer
            Get
                Return _TypeObjet
            End Get
            Set(ByVal value As Integer)
                _TypeObjet = value
            End Set
        End Property

    End Class

End Namespace
