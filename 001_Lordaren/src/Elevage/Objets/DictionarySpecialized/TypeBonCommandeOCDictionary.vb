Option Compare Binary
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization

Namespace Elevage.Objets.DictionarySpecialized
    ''' <summary>
    ''' Dictionnaire des types de bon de commande OC. Utiliser le singleton.
    ''' </summary>
    <System.Serializable()>
    Public NotInheritable Class TypeBonCommandeOCDictionary
        Inherits BaseEdeDiversDictionary

        ''' <summary>
        ''' Created on the first NewInstance call and then reused. Call ReloadFromDatabase to pick
        ''' up database changes.
        ''' </summary>
        Private Shared _Instance As TypeBonCommandeOCDictionary
        Private Shared ReadOnly _Mylock As New Object

#Region " Constructors "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="TypeBonCommandeOCDictionary" /> class. 
        ''' <para>Cannot be called except from inside this class (Factory Method Pattern). </para>
        ''' </summary>
        Private Sub New()
            ' Fixed code passed to the base to select which reference list is loaded.
            MyBase.New("OCBCTY")
        End Sub

        ''' <summary>
        ''' Prevents a default instance of the <see cref="TypeBonCommandeOCDictionary" /> class from being created. 
        ''' <para>Used for deserialization. </para>
        ''' </summary>
        ''' <param name="info">The object that holds the serialized object data.</param>
        ''' <param name="context">The <see cref="System.Runtime.Serialization.StreamingContext" /> that contains contextual information about the source or destination.</param>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' A deserialized instance is a separate object and does not replace the shared one.
            MyBase.New(info, context)
        End Sub

#End Region

#Region " New Instance "

        ''' <summary>
        ''' Retourne l'instance Singleton. 
        ''' </summary>
        ''' <returns>Une instance de <see cref="TypeBonCommandeOCDictionary"/>.</returns>
        Public Shared Function NewInstance() As TypeBonCommandeOCDictionary
            ' Thread safe singleton.
            SyncLock _Mylock
                ' The check and the load run under the lock, so concurrent first calls load only
                ' once. If the load throws, _Instance stays Nothing and the next call retries.
                If _Instance Is Nothing Then
                    _Instance = New TypeBonCommandeOCDictionary()
                End If
                Return _Instance
            End SyncLock
        End Function

#End Region

    End Class
End Namespace
