' Represents a herd management period for the Vosgienne variant. Its data, row reading and
' serialization are all inherited from BasePeriodeConduiteCheptel. This class only adds a business
' type label, a typed Copy, a refusal to reload, and a Detenteur property that queries the
' detenteur from the inherited country and number each time it is read.
#Region " Imports "

Imports Lordaren.Belterex.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Validation
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization

#End Region

Namespace Belterex
''' <summary>
''' Représente une période de conduite d'un cheptel.
''' </summary>
<Serializable()> _
Public NotInheritable Class PeriodeConduiteCheptelVosgienne
    Inherits BasePeriodeConduiteCheptel
    Implements ICopyable(Of PeriodeConduiteCheptelVosgienne)

#Region " Constructeur "

    ''' <summary>
    ''' Passes the row and its position to the base class, which holds all the period's fields.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, _
                    ByVal rowPosition As Integer)

        MyBase.New(dRow, _
                   rowPosition)

    End Sub

    ''' <summary>
    ''' Deserialization constructor; the base class restores every field.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, _
                    ByVal context As StreamingContext)

        MyBase.New(info, _
                   context)

    End Sub

#End Region

#Region "Fonctions de sérialisation"

    ''' <summary>
    ''' No extra state is added, so the base serialization is enough.
    ''' </summary>
    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
                                       ByVal context As StreamingContext)

        MyBase.GetObjectData(info, _
                             context)

    End Sub

    ''' <summary>
    ''' Sérialise les données internes de cet objet.
    ''' </summary>
    ''' <param name="writer">Objet SerializationWriter utilisé pour la sérialisation.</param>
    ''' <param name="context">Objet, éventuellement Nothing, pouvant servir à stocker des informations relatives au contexte.</param>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, _
                                                       ByVal context As Object)

        ' Checked here before delegating, so a Nothing writer is reported under this class's own
        ' parameter name.
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        'Sérialisation des données de la classe mère.
        MyBase.InternalSerializeOwnedData(writer, _
                                          context)

    End Sub

#End Region

#Region "ICopyable"

    ''' <summary>
    ''' Typed wrapper over CopyCore. The cast holds because CopyCore is called on an instance of
    ''' this sealed class.
    ''' </summary>
    Public Shadows Function Copy() As PeriodeConduiteCheptelVosgienne Implements ICopyable(Of PeriodeConduiteCheptelVosgienne).Copy

        Return DirectCast(Me.CopyCore, PeriodeConduiteCheptelVosgienne)

    End Function

#End Region

#Region "GUI Data Members"

    Public Overrides ReadOnly Property TypeEntiteMetier() As String

        Get
            Return ("Période de conduite d'un cheptel Vosgienne")
        End Get

    End Property

#End Region

#Region "Méthodes"

    ''' <summary>
    ''' Adds no column of its own: everything read from the row is handled by the base class.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, _
                                                  ByVal rowPosition As Integer)

        MyBase.FillEntityFromDataRow(dRow, _
                                     rowPosition)

    End Sub

    ''' <summary>
    ''' Reload is refused through the base helper. The Nothing return only completes the getter's
    ''' required return.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow As DataRow

        Get
            MyBase.ThrowNoReloadSupportException()
            Return (Nothing)
        End Get

    End Property

#End Region

#Region " Propriétés "

    ''' <summary>
    ''' Détenteur concerné par la période de conduite.
    ''' </summary>
    Public ReadOnly Property Detenteur() As DetenteurVosgienne

        Get
            ' Runs DetenteurVosgienne.Load on every read, using the inherited PaysDetenteur and
            ' NumDetenteur. No result is kept on this object.
            Return (DetenteurVosgienne.Load(Me.PaysDetenteur, Me.NumDetenteur))
        End Get

    End Property

#End Region

End Class
End Namespace
