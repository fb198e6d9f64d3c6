' Represents one bovine contribution line under verification. It extends Cotisation with four
' figures read from the data row: the computed head count, its rounded form, the head count on the
' current day and the electronic notification rate. From these it derives anomaly flags that
' compare them with the declared NombreBovins. The flags are recomputed on each read, and the
' change hooks re-announce them whenever NombreBovins or FactureAnnule changes. The herd dates
' load lazily: the first read of either date loads the Cheptel for NumeroTiers and caches its
' latest bovine production period, and all of this state travels through binary serialization in a
' fixed order.
Option Explicit On
Option Strict On

Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core

Namespace Facturation.Objets
<Serializable()> _
Public NotInheritable Class CotisationBovineForVerif
    Inherits Cotisation
    Implements ICopyable(Of CotisationBovineForVerif)

    ''' <summary>
    ''' Public parameterless constructor, the only one callable from outside the class; the DataRow
    ''' and serialization constructors are private.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
    ''' <summary>
    ''' Writes this class's own state after the base state. The order of the eight values must match
    ''' the read order in InternalDeserializeOwnedData exactly, or every later value lands in the
    ''' wrong field.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)
        writer.WriteOptimized(_NbBovinsCalcule)
        writer.WriteOptimized(_NbBovinsCalculeArrondi)
        writer.WriteOptimized(_NbBovinsDtJour)
        writer.WriteOptimized(_TauxNotifElectronique)
        ' The cached herd and its loaded flag are written too, so a deserialized copy with the
        ' flag set does not load the Cheptel from storage again.
        writer.WriteObject(_Cheptel)
        writer.Write(_LoadedCheptel)
        writer.WriteOptimized(_DerniereDtDebutBovins)
        writer.WriteOptimized(_DerniereDtFinBovins)
    End Sub
    ''' <summary>
    ''' Reads in the writer's order: base state first, then the four decimals, the herd, the loaded
    ''' flag and the two dates.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            _NbBovinsCalcule = .ReadOptimizedDecimal()
            _NbBovinsCalculeArrondi = .ReadOptimizedDecimal()
            _NbBovinsDtJour = .ReadOptimizedDecimal()
            _TauxNotifElectronique = .ReadOptimizedDecimal()
            _Cheptel = DirectCast(.ReadObject, Cheptel)
            _LoadedCheptel = .ReadBoolean()
            _DerniereDtDebutBovins = .ReadOptimizedDateTime()
            _DerniereDtFinBovins = .ReadOptimizedDateTime()
        End With
    End Sub

    Public Shadows Function Copy() As CotisationBovineForVerif Implements ICopyable(Of CotisationBovineForVerif).Copy
        Return DirectCast(MyBase.CopyCore, CotisationBovineForVerif)
    End Function

    ''' <summary>
    ''' EstAnomalieNombreDifferent, EstAnomalieCheptelVide and EstSansAnomalies are computed from
    ''' NombreBovins and FactureAnnule, so a change to either one is echoed as a change to the three
    ''' derived flags. The base hook runs first.
    ''' </summary>
    Protected Overrides Sub AfterPropertyChanging(ByVal propName As String)
        MyBase.AfterPropertyChanging(propName)
        Select Case propName
            Case "NombreBovins", "FactureAnnule"
                OnPropertyChanging("EstAnomalieNombreDifferent", _
                                   "EstAnomalieCheptelVide", _
                                   "EstSansAnomalies")
        End Select
    End Sub
    ''' <summary>
    ''' Mirror of AfterPropertyChanging for the after-change notification; both property lists must
    ''' stay in step with what the anomaly flags read.
    ''' </summary>
    Protected Overrides Sub AfterPropertyChanged(ByVal propName As String)
        MyBase.AfterPropertyChanged(propName)
        Select Case propName
            Case "NombreBovins", "FactureAnnule"
                OnPropertyChanged("EstAnomalieNombreDifferent", _
                                  "EstAnomalieCheptelVide", _
                                  "EstSansAnomalies")
        End Select
    End Sub
    ''' <summary>
    ''' Fills the base fields first, then the four verification figures unless the entity is
    ''' reloading, in which case the values already held are kept. A NULL column leaves its field
    ''' unchanged, which is zero on a fresh instance.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
        MyBase.FillEntityFromDataRow(dRow, rowPosition)
        If Not IsDataReloading Then
            If Not dRow.IsNull("NbBovinsCalcule") Then _NbBovinsCalcule = CDec(dRow.Item("NbBovinsCalcule"))
            If Not dRow.IsNull("NbBovinsCalculeArrondi") Then _NbBovinsCalculeArrondi = CDec(dRow.Item("NbBovinsCalculeArrondi"))
            If Not dRow.IsNull("NbBovinsDtJour") Then _NbBovinsDtJour = CDec(dRow.Item("NbBovinsDtjour"))
            If Not dRow.IsNull("TauxNotifElectronique") Then _TauxNotifElectronique = CDec(dRow.Item("TauxNotifElectronique"))
        End If
    End Sub

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Cotisation bovine pour vérification"
        End Get
    End Property
    Private _NbBovinsCalcule As Decimal
    Private _NbBovinsCalculeArrondi As Decimal
    ''' <summary>
    ''' Returns the rounded or raw computed count according to the type's NombreBovinsArrondi flag,
    ''' and the raw value when there is no TypeCotisation. Example: raw 12.4 with 12 in the rounded
    ''' column gives 12 when the flag is set and 12.4 otherwise.
    ''' </summary>
    Public ReadOnly Property NombreBovinsCalcule() As Decimal
        Get
            Dim typCot As TypeCotisation = TypeCotisation
            If typCot IsNot Nothing AndAlso typCot.NombreBovinsArrondi Then
                Return _NbBovinsCalculeArrondi
            Else
                Return _NbBovinsCalcule
            End If
        End Get
    End Property
    ''' <summary>
    ''' Positive when the computed count exceeds the declared one: computed 12 against declared 10
    ''' gives 2, and against declared 14 gives -2.
    ''' </summary>
    Public ReadOnly Property DifferenceBovins() As Decimal
        Get
            Return NombreBovinsCalcule - NombreBovins
        End Get
    End Property
    Private _NbBovinsDtJour As Decimal
    Public ReadOnly Property NombreBovinsDateJour() As Decimal
        Get
            Return _NbBovinsDtJour
        End Get
    End Property
    Private _TauxNotifElectronique As Decimal
    Public ReadOnly Property TauxNotifElectronique() As Decimal
        Get
            Return _TauxNotifElectronique
        End Get
    End Property
    ''' <summary>
    ''' True only when neither anomaly holds; And evaluates both properties on every read.
    ''' </summary>
    Public ReadOnly Property EstSansAnomalies() As Boolean
        Get
            Return Not EstAnomalieCheptelVide And Not EstAnomalieNombreDifferent
        End Get
    End Property
    ''' <summary>
    ''' A cancelled invoice never raises this anomaly; otherwise a current-day head count of exactly
    ''' zero does.
    ''' </summary>
    Public ReadOnly Property EstAnomalieCheptelVide() As Boolean
        Get
            Return Not FactureAnnule And NombreBovinsDateJour = 0
        End Get
    End Property
    ''' <summary>
    ''' Compares against NombreBovinsCalcule, so the rounding flag decides the outcome. Computed
    ''' 12.4 against declared 12 is an anomaly unless the rounded value 12 is used.
    ''' </summary>
    Public ReadOnly Property EstAnomalieNombreDifferent() As Boolean
        Get
            Return NombreBovins <> NombreBovinsCalcule
        End Get
    End Property


    ''' <summary>
    ''' Lazily loaded herd state; _LoadedCheptel guards LoadCheptel so the herd is fetched at most
    ''' once per instance after NumeroTiers is set.
    ''' </summary>
    Private _Cheptel As Cheptel
    Private _LoadedCheptel As Boolean = False
    Private _DerniereDtDebutBovins As DateTime
    ''' <summary>
    ''' Each read goes through LoadCheptel; with no NumeroTiers or no bovine period the result is
    ''' DateTime's default value.
    ''' </summary>
    Public ReadOnly Property DerniereDtDebutBovins() As DateTime
        Get
            LoadCheptel()
            Return _DerniereDtDebutBovins
        End Get
    End Property
    Private _DerniereDtFinBovins As DateTime
    Public ReadOnly Property DerniereDtFinBovins() As DateTime
        Get
            LoadCheptel()
            Return _DerniereDtFinBovins
        End Get
    End Property

    ''' <summary>
    ''' Loads the herd of NumeroTiers and keeps the dates of its species "B" production period with
    ''' the latest start. If NumeroTiers is Nothing, nothing loads and the flag stays False, so the
    ''' next read tries again.
    ''' </summary>
    Private Sub LoadCheptel()
        If Not _LoadedCheptel Then
            If NumeroTiers IsNot Nothing Then
                Dim identCheptel As New IdentifiantCheptel(NumeroTiers)
                _Cheptel = Cheptel.Load(identCheptel)

                Dim lastCycle As PeriodeProduction = (From x As PeriodeProduction In _Cheptel.PeriodesProduction _
                                                     Where x.Espece = "B" _
                                                     Order By x.DateDebutProduction Descending).FirstOrDefault
                ' Assigning Nothing to a DateTime gives its default value, which callers then see
                ' for both dates.
                If lastCycle Is Nothing Then
                    _DerniereDtDebutBovins = Nothing
                    _DerniereDtFinBovins = Nothing
                Else
                    _DerniereDtDebutBovins = lastCycle.DateDebutProduction
                    _DerniereDtFinBovins = lastCycle.DateFinProduction
                End If

                ' Set only after a load, so the query never runs again for this instance, even if
                ' NumeroTiers later changes.
                _LoadedCheptel = True
            End If
        End If
    End Sub

End Class
End Namespace
