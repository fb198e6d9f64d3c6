Option Strict On
Option Explicit On
Option Infer On

Imports System.Runtime.Serialization

Namespace Objets.DictionarySpecialized
''' <summary>Singleton Factory responsible for a _DictionarySpecialized</summary>
<Serializable()> Public NotInheritable Class OriginePaiementDictionary
    Inherits BaseFactDictionary

#Region " Constructeurs "

    ''' <summary>Constructeur</summary>
    Private Sub New()
        ' The base constructor loads every ORIGPA entry. Only NewInstance calls this, so the list
        ' is read once per process unless reloaded.
        MyBase.New("ORIGPA")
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
        ' Deserialization only; it produces a separate copy that is never stored in _Instance.
        MyBase.New(serializationInfo, streamingContext)
    End Sub

#End Region

#Region " Méthode(s) "

    ''' <summary>Implémentation de l'interface <see cref="ISerializable"/>.</summary>
    ''' <param name="info">Le <see cref="SerializationInfo"/> à renseigner avec les données de l'objet</param>
    ''' <param name="context">Le <see cref="StreamingContext"/> de destination de cette sérialisation.</param>
    <Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Adds nothing to the base data; the SecurityCritical marking must match
        ' Dictionary.GetObjectData.
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Méthode(s) Partagée(s) "

    ''' <summary>Singleton factory method</summary>
    Public Overloads Shared Function NewInstance() As OriginePaiementDictionary
        ' The lock covers construction, so concurrent first calls load once. If the constructor
        ' throws, _Instance stays Nothing and the next call tries again.
        SyncLock _Mylock
            If _Instance Is Nothing Then
                _Instance = New OriginePaiementDictionary
            End If
            ' All callers share this dictionary.
            Return _Instance
        End SyncLock
    End Function

#End Region

#Region " Champ(s) Partagé(s) "

    ''' <summary>La seule instance possible pour cet objet.</summary>
    Private Shared _Instance As OriginePaiementDictionary

    ''' <summary>Objet de verrouillage utilisé par <see cref="NewInstance"/></summary>
    Private Shared ReadOnly _Mylock As New Object

#End Region

End Class
End Namespace
