Imports GallaTor.Data
Imports GallaTor.Objets.Core.SqlServer
Imports Lordaren.Belterex.Data
Imports System.Runtime.Serialization

''' <summary>
''' Base pour entitées mises à jour dans Belterex
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public MustInherit Class BelterexUpdatableDataEntity
    Inherits SqlServerUpdatableDataEntity

    ''' <summary>
    ''' Constructors only pass through to the base, which fills the entity from a row or from
    ''' serialized data.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Sub New(dRow As System.Data.DataRow, rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

    Protected Sub New(dRow As System.Data.DataRow, rowPosition As Integer, bNoDatastateChangeToPersistant As Boolean)
        MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
    End Sub

    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Sealed so that every subclass writes through the Belterex worker. Calling NewInstance on
    ''' each read picks up a change of server in the context.
    ''' </summary>
    Protected NotOverridable Overrides ReadOnly Property UpdateDataWorker As DBWorker
        Get
            Return BelterexDataWorker.NewInstance()
        End Get
    End Property

End Class
