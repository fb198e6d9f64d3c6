' Three abstract, serializable collection bases, one for each kind of Ede updatable entity, all
' deriving from BaseUpdatableDataEntityCollection. Each seals UpdateDataWorker to the result of
' EdeDataWorker.NewInstance, fetched on every read. They differ only in the entity type they
' accept, and DebuggerStepThrough makes the debugger step over their members.
Imports System.Diagnostics
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Data
Imports Lordaren.Core.Annexes
Imports GallaTor.Data

Namespace Elevage.Objets

''' <summary>
''' Base for collections of EdeLordaren updatable entities. Updates always go through EdeDataWorker,
''' and the sealed property stops subclasses from choosing another worker.
''' </summary>
<DebuggerStepThrough(), Serializable()> _
Public MustInherit Class BaseEdeLordarenUpdatableDataEntityCollection(Of T As EdeLordarenUpdatableDataEntity)
   Inherits BaseUpdatableDataEntityCollection(Of T)

#Region "Constructeurs"

   ''' <summary>
   ''' Protected, so only subclasses create instances.
   ''' </summary>
   Protected Sub New()
      MyBase.New()
   End Sub

      ''' <summary>
      ''' Deserialization constructor; passes the serialization info and context straight to the
      ''' base constructor.
      ''' </summary>
      Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
         MyBase.New(info, context)
      End Sub

#End Region

#Region "Overrides"

   Protected Overrides NotOverridable ReadOnly Property UpdateDataWorker() As DBWorker
      Get
         Return EdeDataWorker.NewInstance
      End Get
   End Property

#End Region

End Class

''' <summary>
''' Same worker routing as the Lordaren base, for EdeUpdatableDataEntity items.
''' </summary>
<DebuggerStepThrough(), Serializable()> _
Public MustInherit Class BaseEdeUpdatableDataEntityCollection(Of T As EdeUpdatableDataEntity)
   Inherits BaseUpdatableDataEntityCollection(Of T)

#Region "Constructeurs"

   Protected Sub New()
      MyBase.New()
   End Sub

      Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
         MyBase.New(info, context)
      End Sub

#End Region

#Region "Overrides"

   Protected Overrides NotOverridable ReadOnly Property UpdateDataWorker() As DBWorker
      Get
         Return EdeDataWorker.NewInstance
      End Get
   End Property

#End Region

End Class

''' <summary>
''' Collection base for EdeUpdatableDataEntityAvecHistoMaj items, again updating only through
''' EdeDataWorker.
''' </summary>
<DebuggerStepThrough(), Serializable()> _
Public MustInherit Class BaseEdeUpdatableDataEntityAvecHistoMajCollection(Of T As EdeUpdatableDataEntityAvecHistoMaj)
   Inherits BaseUpdatableDataEntityCollection(Of T)

#Region "Constructeurs"

   Protected Sub New()
      MyBase.New()
   End Sub

   ''' <summary>
   ''' Required by the Serializable pattern; hands info and context to the base unchanged.
   ''' </summary>
   Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
   End Sub

#End Region

#Region "Overrides"

   ''' <summary>
   ''' Sealed like the two other bases, so collections of entities with update history cannot switch
   ''' to another worker.
   ''' </summary>
   Protected Overrides NotOverridable ReadOnly Property UpdateDataWorker() As DBWorker
      Get
         Return EdeDataWorker.NewInstance
      End Get
   End Property

#End Region

End Class

End Namespace
