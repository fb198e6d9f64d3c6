' Describes a livestock invoice. It adds two read-only values taken from the active dairy unit of
' the invoice's tiers, when that tiers is a herd. Because both values depend on Tiers, the
' overrides for property-changing and property-changed notifications also raise notifications for
' these two names whenever Tiers changes. The order is: the derived names first, then the base
' handling.
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage.Objets.Belterex

Namespace Facturation.Objets

  ''' <summary>
  ''' Facture élevage.
  ''' </summary>
  <Serializable()>
  Public NotInheritable Class FactureElevage
    Inherits Facture
    Implements ICopyable(Of FactureElevage)

#Region " Constructeurs "

    Public Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Row-based constructor. The base Facture fills the entity from the row.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Int32)
      MyBase.New(dRow, rowPosition)
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)>
    Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

#End Region

#Region " Sérialisation "

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)>
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " ICopyable "

    Public Function Copy() As FactureElevage Implements ICopyable(Of FactureElevage).Copy
      Return DirectCast(MyBase.CopyCore(), FactureElevage)
    End Function

#End Region

#Region " DataEntity "

    ''' <summary>
    ''' Before Tiers changes, the two derived properties are announced as changing too, because
    ''' their values come from Tiers.
    ''' </summary>
    Protected Overrides Sub AfterPropertyChanging(ByVal propName As String)
      If propName = "Tiers" Then
        MyBase.OnPropertyChanging(New String() {"CheptelNumeroSecteurCL", "CheptelNomControleurSecteurCL"})
      End If
      MyBase.AfterPropertyChanging(propName)
    End Sub

    ''' <summary>
    ''' After Tiers changes, the derived names are notified through the KeepDatastate variant of the
    ''' base notification, then the base processing runs for Tiers itself.
    ''' </summary>
    Protected Overrides Sub AfterPropertyChanged(ByVal propName As String)
      If propName = "Tiers" Then
        MyBase.OnPropertyChangedWithKeepDatastate(New String() {"CheptelNumeroSecteurCL", "CheptelNomControleurSecteurCL"})
      End If
      MyBase.AfterPropertyChanged(propName)
    End Sub

#End Region

#Region " Propriétés "

    ''' <summary>
    ''' Returns an empty string when the tiers is not a herd or when the herd has no active dairy
    ''' unit. The DirectCast depends on the TypeTiers check above it.
    ''' </summary>
    Public ReadOnly Property CheptelNumeroSecteurCL() As String
      Get
        If Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
          Dim chpt As Cheptel = DirectCast(Tiers, Cheptel)
          If chpt.UniteLaitiereActive Is Nothing Then
            Return String.Empty
          End If
          Return chpt.UniteLaitiereActive.NumSecteur
        End If
        Return String.Empty
      End Get
    End Property

    ''' <summary>
    ''' Follows the same rules as CheptelNumeroSecteurCL but returns the controller name of the
    ''' active unit.
    ''' </summary>
    Public ReadOnly Property CheptelNomControleurSecteurCL() As String
      Get
        If Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
          Dim chpt As Cheptel = DirectCast(Tiers, Cheptel)
          If chpt.UniteLaitiereActive Is Nothing Then
            Return String.Empty
          End If
          Return chpt.UniteLaitiereActive.NomControleur
        End If
        Return String.Empty
      End Get
    End Property

#End Region

  End Class

End Namespace
