Option Compare Binary
Option Explicit On
Option Strict On
Imports GallaTor.Data
Imports GallaTor.Objets.Core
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
    Public MustInherit Class EdeLordarenUpdatableDataEntity
        Inherits Lordaren.Core.Objets.BaseLordarenUpdatableDataEntity

#Region "Constructors"

        ''' <inheritdoc/>
        Protected Sub New()
            ' Constructors only forward to the Lordaren.Core base. This class adds no state; it
            ' only fixes which data worker is used.
            MyBase.New()
        End Sub

        ''' <inheritdoc/>
        Protected Sub New(ByVal regleAffichage As Lordaren.Core.Objets.RegleAutorisationEntite,
                            ByVal regleAjout As Lordaren.Core.Objets.RegleAutorisationEntite,
                            ByVal regleModification As Lordaren.Core.Objets.RegleAutorisationEntite,
                            ByVal regleSuppression As Lordaren.Core.Objets.RegleAutorisationEntite)
            ' The four rules govern display, add, modify and delete of the entity, in that order
            ' of arguments.
            MyBase.New(regleAffichage, regleAjout, regleModification, regleSuppression)
        End Sub

        ''' <inheritdoc/>
        Protected Sub New(ByVal regleAffichage As Lordaren.Core.Objets.RegleAutorisationEntite,
                            ByVal regleAjout As Lordaren.Core.Objets.RegleAutorisationEntite,
                            ByVal regleModification As Lordaren.Core.Objets.RegleAutorisationEntite,
                            ByVal regleSuppression As Lordaren.Core.Objets.RegleAutorisationEntite,
                            ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Same rules, with the entity filled from the given row.
            MyBase.New(regleAffichage, regleAjout, regleModification, regleSuppression, dRow, rowPosition)
        End Sub

        ''' <inheritdoc />
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <inheritdoc />
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, ByVal bNoDatastateChangeToPersistant As Boolean)
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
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
                ' NotOverridable, so every subclass persists through EdeDataWorker. A new worker
                ' is obtained on each access.
                Return Lordaren.Elevage.Data.EdeDataWorker.NewInstance()
            End Get
        End Property

#End Region

    End Class
End Namespace
