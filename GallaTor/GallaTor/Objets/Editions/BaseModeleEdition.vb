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

        ''' <summary>
        ''' These fields are copied once from the capacity given to the constructor, and afterwards
        ''' change only when the model is deserialized, so a model keeps what its source reported at
        ''' the time it was built.
        ''' </summary>
        Private _CodeModele As Integer
        Private _Titre As String
        Private _HasReedition As Boolean
        Private _CanEditMasse As Boolean
        Private _CanEditPonctuelle As Boolean
        Private _CanEditRelance As Boolean
        Private _CanSuiviReponse As Boolean
        Private _ShowInList As Boolean
        ' Class of the publipostage that prints the model's documents.
        Private _ClassType As Type

        ''' <summary>
        ''' Leaves every field at its default: code 0, title Nothing, all flags False and ClassType
        ''' Nothing.
        ''' </summary>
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
            _CanEditMasse = capaciteModele.CanEditMasse
            _CanEditPonctuelle = capaciteModele.CanEditPonctuelle
            _CanEditRelance = capaciteModele.CanEditRelance
            _CanSuiviReponse = capaciteModele.CanSuiviReponse
            _ShowInList = capaciteModele.ShowInList
            ' GetType returns the runtime class of the argument, not ICapaciteEdition, so a
            ' publipostage passed here records its own derived class.
            _ClassType = capaciteModele.GetType()
        End Sub

        ''' <summary>Deserialization constructor.</summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' The order of writes here must match the order of reads in InternalDeserializeOwnedData
        ''' exactly: base data, code, title, the six flags, then the class name; a new field must go
        ''' at the same position in both.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_CodeModele)
            writer.WriteOptimized(_Titre)
            writer.Write(_HasReedition)
            writer.Write(_CanEditMasse)
            writer.Write(_CanEditPonctuelle)
            writer.Write(_CanEditRelance)
            writer.Write(_CanSuiviReponse)
            writer.Write(_ShowInList)
            ' The type is stored by its assembly-qualified name so that Type.GetType can find it
            ' in another assembly; an empty string stands for no type.
            writer.WriteOptimized(If(_ClassType Is Nothing, String.Empty, _ClassType.AssemblyQualifiedName))
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            MyBase.InternalDeserializeOwnedData(reader, context)
            ' Reads follow the writer's order; any shift would put the wrong values in the fields
            ' that follow.
            _CodeModele = reader.ReadOptimizedInt32()
            _Titre = reader.ReadOptimizedString()
            _HasReedition = reader.ReadBoolean()
            _CanEditMasse = reader.ReadBoolean()
            _CanEditPonctuelle = reader.ReadBoolean()
            _CanEditRelance = reader.ReadBoolean()
            _CanSuiviReponse = reader.ReadBoolean()
            _ShowInList = reader.ReadBoolean()
            Dim className As String = reader.ReadOptimizedString()
            ' Type.GetType with only a name returns Nothing when the type cannot be found, so a
            ' class that no longer loads leaves ClassType as Nothing instead of throwing.
            _ClassType = If(String.IsNullOrEmpty(className), Nothing, Type.GetType(className))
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

        ''' <summary>
        ''' When the source is a BaseOfficeInteropPublipostage, these four flags default to whether
        ''' it implements IEditionMasse, IEditionPonctuelle(Of TEntity), IEditionRelance and
        ''' ISuiviReponse, unless the derived class overrides them.
        ''' </summary>
        Public ReadOnly Property CanEditMasse As Boolean Implements ICapaciteEdition.CanEditMasse
            Get
                Return _CanEditMasse
            End Get
        End Property

        Public ReadOnly Property CanEditPonctuelle As Boolean Implements ICapaciteEdition.CanEditPonctuelle
            Get
                Return _CanEditPonctuelle
            End Get
        End Property

        Public ReadOnly Property CanEditRelance As Boolean Implements ICapaciteEdition.CanEditRelance
            Get
                Return _CanEditRelance
            End Get
        End Property

        Public ReadOnly Property CanSuiviReponse As Boolean Implements ICapaciteEdition.CanSuiviReponse
            Get
                Return _CanSuiviReponse
            End Get
        End Property

        ''' <summary>Class of the publipostage that prints the model's documents.</summary>
        Public ReadOnly Property ClassType As Type
            Get
                ' This is Nothing for a model built with the parameterless constructor, or when
                ' the stored class name was empty or could not be resolved.
                Return _ClassType
            End Get
        End Property

        Public ReadOnly Property ShowInList As Boolean Implements ICapaciteEdition.ShowInList
            Get
                Return _ShowInList
            End Get
        End Property

    End Class

End Namespace
