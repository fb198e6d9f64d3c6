Imports Lordaren.Elevage.Objets.Belterex.DictionaryGen
Imports Lordaren.Elevage.Objets.Belterex.DictionaryGen.DictionaryKey
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized
Imports System

Namespace Belterex.DictionarySpecialized
    ''' <summary>
    ''' Single shared table of document types, reached through NewInstance because the constructor
    ''' is private.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class TypeDocumentDictionary : Inherits BaseBelterexDiversDictionary

#Region " Singleton "
        ' Plus d'infos sur http://www.codeproject.com/csharp/singleton.asp

        Private Shared _Instance As TypeDocumentDictionary

        '''<summary>
        ''' Pattern de Verouillage (Génie, C'est exactement le cas de figure ou ce pattern a tout son sens)
        ''' </summary>
        Private Shared ReadOnly _Mylock As New Object

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Constructeur par défaut (Type Document)
        ''' </summary>
        Private Sub New()
            ' The code passed to the base class selects the document-type table, so every caller
            ' shares this one table.
            MyBase.New("TYPDOC")
        End Sub

        ''' <summary>
        ''' Used only by deserialization; the object it builds is separate from the one held in
        ''' _Instance.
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
        Public Shared Function NewInstance() As TypeDocumentDictionary
            ' The check and the creation share one lock, so concurrent first calls cannot produce
            ' two instances.
            SyncLock _Mylock
                If _Instance Is Nothing Then
                    _Instance = New TypeDocumentDictionary
                End If
                Return _Instance
            End SyncLock
        End Function

#End Region

    End Class
End Namespace
