Imports Lordaren.Progs.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports System.Runtime.Serialization
Imports System.Security.Permissions

Namespace Lordaren.Progs.Objets

    ''' <summary>
    ''' Base for the updatable entities of this layer. Saves always go through ProgsDataWorker.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class ProgsUpdatableDataEntity : Inherits SqlServerUpdatableDataEntity

#Region " Constructeurs "

        Protected Sub New()

            MyBase.New()

        End Sub

        ''' <summary>
        ''' Utilisez ce constructeur dans une classe dérivée pour créer et charger à la fois le DbRow et le DataRow
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            MyBase.New(dRow, rowPosition)

        End Sub

        ''' <summary>
        ''' Utilisez ce constructeur dans une classe dérivée pour charger à partir d'une autre DataRow
        ''' Celle fournie en paramètre ne sera pas référencée
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, ByVal bNoDatastateChangeToPersistant As Boolean)

            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)

        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

#End Region

#Region " Data "

        ''' <summary>
        ''' NotOverridable so no entity can save elsewhere. NewInstance is called on every read, so
        ''' a server change is picked up on the next save.
        ''' </summary>
        Protected NotOverridable Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                Return ProgsDataWorker.NewInstance
            End Get
        End Property

#End Region

    End Class

End Namespace
