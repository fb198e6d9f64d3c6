' Represents one animal movement for the Vosgienne breed, built on the common BaseMouvement.
' FillEntityFromDataRow reads the animal and entering herd, the entry date and cause, then the
' optional exit, seller and buyer, turning null columns into empty strings or Nothing. The related
' animal, herd and herd address are loaded on demand from the stored identifiers through the
' breed's own BovinVosgienne and CheptelVosgienne classes. Reloading from the database is refused.
Imports System.Runtime.Serialization
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.Core
Imports GallaTor.Data

Namespace Belterex

''' <summary>Mouvement d'un animal</summary>
<Serializable()>
Public NotInheritable Class MvtVosgienne
    Inherits BaseMouvement
    Implements ICopyable(Of MvtVosgienne)

#Region " Sérialisation "
    Private Sub New(dRow As DataRow, rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Checks the writer and then writes only the base data, so this type adds no serialized state
    ''' of its own.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)
    End Sub

#End Region

#Region " Copiable "
    ''' <summary>
    ''' Shadows the base Copy with a typed version; CopyCore must produce a MvtVosgienne, or
    ''' DirectCast throws InvalidCastException.
    ''' </summary>
    Public Shadows Function Copy() As MvtVosgienne Implements GallaTor.Objets.Core.ICopyable(Of Lordaren.Elevage.Objets.Belterex.MvtVosgienne).Copy
        Return DirectCast(MyBase.CopyCore(), MvtVosgienne)
    End Function

#End Region

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Mouvement d'un bovin (Race Vosgienne)"
        End Get
    End Property

#Region " Chargement des données d'un datarow "
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, _
                                    ByVal rowPosition As Integer)
        If dRow Is Nothing Then
            Throw New ArgumentNullException("dRow")
        End If

        'ENTREES
        'Bovin et cheptel entrant
        Me.SetNumAnimal(dRow.Item("COPAIP").ToString, _
                        dRow.Item("NUNATI").ToString)

        Me.SetCheptel(dRow.Item("COPACH").ToString, _
                      dRow.Item("CHEIPG").ToString)

        ' DAENCH must hold a date: unlike the exit date it is read without a null check, and CDate
        ' on DBNull throws.
        Me.SetDateEntree(CDate(dRow.Item("DAENCH")))
        Me.SetCauseEntree(dRow.Item("CAENTR").ToString)

        '------------------------------------------------------
        'SORTIE le cas échéant
        If Not dRow.IsNull("DASORT") Then
            Me.SetDateSortie(CDate(dRow.Item("DASORT")))
        Else
            Me.SetDateSortie(Nothing)
        End If
        If Not dRow.IsNull("CASORT") Then
            Me.SetCauseSortie(dRow.Item("CASORT").ToString)
        Else
            Me.SetCauseSortie(String.Empty)
        End If

        '------------------------------------------------------
        'VENDEUR et ACHETEUR le cas échéant (c'est théorique car ce champ est encore présent
        'dans la BDD et dans le modèle mais n'est plus utilisé)
        If Not dRow.IsNull("COOVEN") Then
            Me.SetNomVendeur(dRow.Item("COOVEN").ToString)
        Else
            Me.SetNomVendeur(String.Empty)
        End If

        ' The seller herd is set only when both its country code and number are present; if either
        ' is null, both parts become empty strings. And evaluates both IsNull calls.
        If Not dRow.IsNull("COPAVE") And Not dRow.IsNull("NUCHVE") Then
            Me.SetCheptVendeur(dRow.Item("COPAVE").ToString, _
                               dRow.Item("NUCHVE").ToString)
        Else
            Me.SetCheptVendeur(String.Empty, String.Empty)
        End If

        If Not dRow.IsNull("COOACH") Then
            Me.SetNomAcheteur(dRow.Item("COOACH").ToString)
        Else
            Me.SetNomAcheteur(String.Empty)
        End If

        ' The buyer herd follows the same rule: both columns present, or two empty strings.
        If Not dRow.IsNull("COPAAC") And Not dRow.IsNull("NUCHAC") Then
            Me.SetCheptAcheteur(dRow.Item("COPAAC").ToString, _
                                dRow.Item("NUCHAC").ToString)
        Else
            Me.SetCheptAcheteur(String.Empty, String.Empty)
        End If

    End Sub

    ''' <summary>
    ''' Reload is not supported for this type; the base helper is called on every read of this
    ''' property.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            MyBase.ThrowNoReloadSupportException()
            Return Nothing
        End Get
    End Property
#End Region

    '===========================================================
    'Génération des objets liés

    Protected Overrides Function LoadCoordonneesCheptel( _
                    chep As Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel) As GallaTor.Objets.Core.IAdresse
        ' A Nothing herd identifier gives Nothing instead of calling CheptelVosgienne.Load.
        If chep Is Nothing Then
            Return Nothing
        Else
            Return CheptelVosgienne.Load(chep)
        End If
    End Function

#Region " Objets liés "

    ''' <summary>
    ''' Each read calls BovinVosgienne.Load again, with no caching here. Because this is Shadows,
    ''' code holding a BaseMouvement reference still gets the base property.
    ''' </summary>
    Public Shadows ReadOnly Property Bovin() As BovinVosgienne
        Get
            Return BovinVosgienne.Load(Me.NumeroBovin)
        End Get
    End Property

    ''' <summary>
    ''' Same rule for the herd: a new CheptelVosgienne.Load on each read, hidden from BaseMouvement
    ''' references by Shadows.
    ''' </summary>
    Public Shadows ReadOnly Property Cheptel() As CheptelVosgienne
        Get
            Return CheptelVosgienne.Load(Me.NumeroCheptel)
        End Get
    End Property

#End Region

End Class
End Namespace
