Option Strict On
Option Explicit On
Option Infer On

Imports GallaTor.Extensions
Imports System.Runtime.Serialization

Imports Lordaren.Facturation.Objets.DictionarySpecialized

Namespace Objets.DictionarySpecialized
''' <summary>Singleton Factory responsible for a _DictionarySpecialized</summary>
<Serializable()> Public NotInheritable Class MoisCLDictionary
    Inherits BaseFactDictionary

#Region " Constructeurs "

    ''' <summary>Constructeur</summary>
    ''' <param name="typePeriode">Le type de période utilisé.</param>
    Private Sub New(ByVal typePeriode As TypePeriodeFacturation)
        ' The base constructor has already loaded every MOISCL row, so the filter below can only
        ' remove entries. The inherited ReloadFromDatabase refills all rows and drops the empty
        ' key added for NoPeriode.
        MyBase.New("MOISCL")

        ' ToutesPeriodes keeps the full list untouched.
        If typePeriode <> TypePeriodeFacturation.ToutesPeriodes Then
            Dim refs As List(Of String)
            refs = New List(Of String)

            ' Keys are collected first and removed afterwards, because removing entries while
            ' enumerating Keys throws InvalidOperationException.
            For Each key As String In Keys
                Select Case typePeriode
                    ' NoPeriode drops every loaded key.
                    Case TypePeriodeFacturation.NoPeriode
                        refs.Add(key)
                    ' Mensuel keeps only keys starting with 0 or 1. For example, "03" stays, while
                    ' "B1" and an empty key are removed.
                    Case TypePeriodeFacturation.Mensuel
                        If Not (key.StartsWith("0", StringComparison.OrdinalIgnoreCase) Or key.StartsWith("1", StringComparison.OrdinalIgnoreCase)) Then
                            refs.Add(key)
                        End If
                    ' Bimensuel keeps only keys starting with B or b.
                    Case TypePeriodeFacturation.Bimensuel
                        If Not key.StartsWith("B", StringComparison.OrdinalIgnoreCase) Then
                            refs.Add(key)
                        End If
                    Case TypePeriodeFacturation.ToutesPeriodes
                        Continue For
                    ' This is reached on the first key only. With an empty load, an unsupported
                    ' period yields an empty dictionary instead of throwing.
                    Case Else
                        Throw New InvalidOperationException("La période <{0}-{1}> n'est pas prise en charge dans la création d'un dictionnaire <MoisCLDictionary>.".ToFormatInvariant(CInt(typePeriode), [Enum].GetName(GetType(TypePeriodeFacturation), typePeriode)))
                End Select
            Next

            For Each selectedRef As String In refs
                Remove(selectedRef)
            Next

            ' Every key was removed above, so this Add cannot collide; the result holds this
            ' single entry.
            If typePeriode = TypePeriodeFacturation.NoPeriode Then
                Add(String.Empty, New RefFacturationDivers("MOISCL", String.Empty, "[N/A]"))
            End If
        End If
    End Sub

    ''' <summary>Constructeur.</summary>
    ''' <param name="serializationInfo">Initialisé avec les propriétés ObjectData d'une instance sérialisée de l'objet à désérialiser.</param>
    ''' <param name="streamingContext">Initialisé avec les propriétés StreamingContext associées à l'instance sérialisée d'objet à désérialiser.</param>
    ''' <remarks>
    ''' <para>* Si vous dérivez d'une classe qui implémente ISerializable, vous DEVEZ exposer un constructeur qui prend ces deux paramètres.</para>
    ''' <para>* Si la classe dérivée est marquée Sealed (NotInheritable en VB), alors le constructeur DEVRAIT être Private, Sinon il DEVRAIT être Friend.</para>
    ''' <para>* Sert à la sérialisation</para>
    ''' </remarks>
    Private Sub New(ByVal serializationInfo As SerializationInfo,
                    ByVal streamingContext As StreamingContext)
        ' Deserialized copies are not registered in _Instance.
        MyBase.New(serializationInfo, streamingContext)
    End Sub

#End Region

#Region " Méthode(s) "

    ''' <summary>Implémentation de l'interface <see cref="ISerializable"/>.</summary>
    ''' <param name="info">Le <see cref="SerializationInfo"/> à renseigner avec les données de l'objet</param>
    ''' <param name="context">Le <see cref="StreamingContext"/> de destination de cette sérialisation.</param>
    <Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
#End Region

#Region " Méthode(s) Partagée(s) "

    ''' <summary>Singleton factory method</summary>
    Public Overloads Shared Function NewInstance(ByVal typePeriode As TypePeriodeFacturation) As MoisCLDictionary
        ' One dictionary is cached per period, each from its own database read under the lock. If
        ' construction throws, nothing is cached and the next call retries.
        SyncLock _Mylock
            If _Instance Is Nothing Then
                _Instance = New Dictionary(Of TypePeriodeFacturation, MoisCLDictionary)()
            End If
            If Not _Instance.ContainsKey(typePeriode) Then
                Dim oNew As MoisCLDictionary
                oNew = New MoisCLDictionary(typePeriode)
                _Instance.Add(typePeriode, oNew)
            End If
            Return _Instance(typePeriode)
        End SyncLock
    End Function

#End Region

#Region " Champ(s) Partagé(s) "

    ''' <summary>La seule instance possible pour cet objet.</summary>
    Private Shared _Instance As Dictionary(Of TypePeriodeFacturation, MoisCLDictionary)

    ''' <summary>Objet de verrouillage utilisé par <see cref="NewInstance"/></summary>
    Private Shared ReadOnly _Mylock As New Object

#End Region

End Class
End Namespace
