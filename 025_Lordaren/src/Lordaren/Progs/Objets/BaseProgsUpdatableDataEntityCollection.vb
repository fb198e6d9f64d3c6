' Generic base for collections of Progs entities. It fixes the data worker used when saving items
' to the shared ProgsDataWorker, so derived collections write through the same EDE connection as
' the entities themselves.
Imports Lordaren.Progs.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization

Namespace Lordaren.Progs.Objets

    <Serializable(), DebuggerStepThrough()> _
    Public MustInherit Class BaseProgsUpdatableDataEntityCollection(Of T As {ProgsUpdatableDataEntity}) : Inherits BaseUpdatableDataEntityCollection(Of T)

#Region " Code spécifique aux objets de mise à jour de données "

        Protected Sub New()

            MyBase.New()

        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

#End Region

#Region " Data "

        Protected NotOverridable Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                ' Fetched on every access rather than stored, so a server change in the context is
                ' picked up.
                Return ProgsDataWorker.NewInstance
            End Get
        End Property

#End Region

    End Class

End Namespace
