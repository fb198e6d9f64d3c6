Option Strict On
Option Explicit On
Option Infer On

Imports System.Runtime.Serialization

Namespace Objets.DictionarySpecialized
''' <summary>Base class de <see cref="RefFacturationDiversCollection"/>, utilisée pour les membres de type <c>Dictionnaire</c>.</summary>
<Serializable()> Public MustInherit Class BaseFactDictionary
    Inherits Dictionary(Of String, RefFacturationDivers)

#Region " Constructeurs "

    ''' <summary>Constructeur</summary>
    ''' <param name="code">Le code de l'entrée à récupérer.</param>
    Protected Sub New(ByVal code As String)
        ' _Code must be set before the load below, which reads it; ReloadFromDatabase reuses the
        ' same value later.
        _Code = code

        ' Entries are keyed by ValRef. If Load returns two rows with the same ValRef,
        ' Dictionary.Add throws ArgumentException; a null ValRef throws ArgumentNullException.
        ' Either way, construction fails.
        For Each ff As RefFacturationDivers In RefFacturationDiversCollection.Load(Me._Code)
            MyBase.Add(ff.ValRef, ff)
        Next ff
    End Sub

    ''' <summary>Constructeur.</summary>
    ''' <param name="serializationInfo">Initialisé avec les propriétés ObjectData d'une instance sérialisée de l'objet à désérialiser.</param>
    ''' <param name="streamingContext">Initialisé avec les propriétés StreamingContext associées à l'instance sérialisée d'objet à désérialiser.</param>
    ''' <remarks>
    ''' <para>* Si vous dérivez d'une classe qui implémente ISerializable, vous DEVEZ exposer un constructeur qui prend ces deux paramètres.</para>
    ''' <para>* Si la classe dérivée est marquée Sealed (NotInheritable en VB), alors le constructeur DEVRAIT être Private, Sinon il DEVRAIT être Friend.</para>
    ''' <para>* Sert à la sérialisation</para>
    ''' </remarks>
    Protected Sub New(ByVal serializationInfo As SerializationInfo,
                      ByVal streamingContext As StreamingContext)
        ' Only the base dictionary data is restored; Dictionary fills its entries later, in
        ' OnDeserialization. _Code is not part of the serialized state and stays Nothing in a
        ' deserialized copy.
        MyBase.New(serializationInfo, streamingContext)
    End Sub

#End Region

#Region " Control Dictionary(Of>String, RefFacturationDivers>) "

    ''' <summary>Implémentation de l'interface <see cref="ISerializable"/>.</summary>
    ''' <param name="info">Le <see cref="SerializationInfo"/> à renseigner avec les données de l'objet</param>
    ''' <param name="context">Le <see cref="StreamingContext"/> de destination de cette sérialisation.</param>
    <Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(
                                        ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Méthode(s) "

    ''' <summary>Force a reload from the database</summary>
    Public Sub ReloadFromDatabase()
        ' Clear runs before Load, so readers can see an empty dictionary during the reload, and it
        ' stays empty if Load throws. No lock is taken here.
        Me.Clear()
        For Each ff As RefFacturationDivers In RefFacturationDiversCollection.Load(Me._Code)
            MyBase.Add(ff.ValRef, ff)
        Next ff
    End Sub

#End Region

#Region " Champ(s) Privé(s) "

    ''' <summary>Code de base de recherche pour l'objet.</summary>
    Private ReadOnly _Code As String

#End Region

End Class
End Namespace
