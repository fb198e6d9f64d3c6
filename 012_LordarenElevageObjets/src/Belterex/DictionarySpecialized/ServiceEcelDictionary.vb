Option Strict On
Option Explicit On

Imports Lordaren.Elevage.Objets.Belterex.DictionaryGen
Imports Lordaren.Elevage.Objets.Belterex.DictionaryGen.DictionaryKey
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized
Imports System

Namespace Belterex.DictionarySpecialized

    ''' <summary>
    ''' Single shared table of service codes: the constructor is private, so outside deserialization
    ''' NewInstance is the only way to get one.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class ServiceEcelDictionary : Inherits BaseBelterexDiversDictionary

#Region " Singleton "
        ' Plus d'infos sur http://www.codeproject.com/csharp/singleton.asp

        Private Shared _Instance As ServiceEcelDictionary

        '''<summary>
        ''' Pattern de Verouillage (Génie, C'est exactement le cas de figure ou ce pattern a tout son sens)
        ''' </summary>
        Private Shared ReadOnly _Mylock As New Object

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Constructeur par défaut (Service Conseil d'Elevage)
        ''' </summary>
        Private Sub New()
            ' The code passed to the base class selects the table this instance stands for, so
            ' every caller of NewInstance gets the same table.
            MyBase.New("SERVCL")
        End Sub

        ''' <summary>
        ''' Deserialization calls this constructor by reflection even though it is private; the
        ''' object it builds is separate from the one held in _Instance.
        ''' </summary>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' Appel au constructeur de la classe mère
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Implémentation des méthodes d'ISerializable "
        ''' <summary>
        ''' Méthode de sérialisation de cet objet
        ''' </summary>
        ''' <param name="info">Info pour sérialiser l'objet</param>
        ''' <param name="context">Contexte de streaming</param>

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' On appelle d'abord la méthode de la classe mère
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Methodes d'Instanciation de l'objet"

        ''' <summary>
        ''' Création d'une instance unique de cet objet (Pattern Singleton)
        ''' </summary>
        ''' <returns>Une instance unique de cet objet</returns>
        Public Shared Function NewInstance() As ServiceEcelDictionary
            ' The null check and the assignment sit inside one lock, so two threads calling at the
            ' same time cannot each build their own instance.
            SyncLock _Mylock
                If _Instance Is Nothing Then
                    _Instance = New ServiceEcelDictionary
                End If
                Return _Instance
            End SyncLock
        End Function

#End Region

    End Class

End Namespace
