Option Compare Binary
Option Explicit On
Option Strict On
Imports GallaTor.Objets.Core.SqlServer
Imports System.Runtime.Serialization
Imports System.Diagnostics

Namespace Elevage.Objets

    ''' <summary>
    ''' Base class for business objects.
    ''' </summary>
    ''' <remarks>
    ''' This class is <c>MustInherit</c> (<c>abstract</c>) because we don't want anyone creating an instance of this base class.
    ''' Instead we want them to create instances of subclasses.
    ''' </remarks>
    <System.Serializable(), DebuggerStepThrough()>
    Public MustInherit Class EdeUpdatableDataEntityAvecHistoMaj
        Inherits SqlServerUpdatableDataEntityAvecHistoMaj

#Region "Constructors"

        ''' <inheritdoc/>
        Protected Sub New()
            ' Same role as EdeUpdatableDataEntity, built on the base class that keeps update
            ' history.
            MyBase.New()
        End Sub

        ''' <inheritdoc />
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <inheritdoc />
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Methodes "

        ''' <inheritdoc />
        Protected NotOverridable Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                ' NotOverridable, so every subclass saves through EdeDataWorker. A new worker is
                ' obtained on each access.
                Return Lordaren.Elevage.Data.EdeDataWorker.NewInstance()
            End Get
        End Property

#End Region

    End Class
End Namespace
