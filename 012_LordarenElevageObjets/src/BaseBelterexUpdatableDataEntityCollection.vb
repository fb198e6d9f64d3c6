Imports Lordaren.Elevage.Objets.MajIC
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports GallaTor.Data

''' <summary>
''' Base for Belterex entity collections. Because it is DebuggerStepThrough, the debugger steps over
''' its members.
''' </summary>
<Serializable(), System.Diagnostics.DebuggerStepThrough()> _
Public MustInherit Class BaseBelterexUpdatableDataEntityCollection(Of T As BelterexUpdatableDataEntity)
    Inherits BaseUpdatableDataEntityCollection(Of T)

    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Sealed here so every derived collection saves through a new BelterexDataWorker instance.
    ''' </summary>
    Protected NotOverridable Overrides ReadOnly Property UpdateDataWorker() As DBWorker
        Get
            Return BelterexDataWorker.NewInstance()
        End Get
    End Property
End Class
