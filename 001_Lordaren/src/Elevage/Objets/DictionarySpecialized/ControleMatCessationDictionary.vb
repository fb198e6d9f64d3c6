Option Compare Binary
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization

Namespace Elevage.Objets.DictionarySpecialized
    ''' <summary>
    ''' Dictionnaire des données Motif de cessation pour les contrôles de performance bovine. Utiliser le singleton.
    ''' </summary>
    <System.Serializable()>
    Public NotInheritable Class ControleMatCessationDictionary
        Inherits BaseEdeDiversDictionary

        ''' <summary>
        ''' Created on the first NewInstance call and then reused. Call ReloadFromDatabase to pick
        ''' up database changes.
        ''' </summary>
        Private Shared _Instance As ControleMatCessationDictionary
        Private Shared ReadOnly _Mylock As New Object

#Region " Constructors "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ControleMatCessationDictionary" /> class. 
        ''' <para>Cannot be called except from inside this class (Factory Method Pattern). </para>
        ''' </summary>
        Private Sub New()
            ' Fixed code passed to the base to select which reference list is loaded.
            MyBase.New("MATCES")
        End Sub

        ''' <summary>
        ''' Prevents a default instance of the <see cref="ControleMatCessationDictionary" /> class from being created. 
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
        ''' <returns>Une instance de <see cref="ControleMatCessationDictionary"/>.</returns>
        Public Shared Function NewInstance() As ControleMatCessationDictionary
            ' Thread safe singleton.
            SyncLock _Mylock
                ' The check and the database load happen under the lock, so concurrent first calls
                ' load only once. If the load throws, _Instance stays Nothing and the next call
                ' retries.
                If _Instance Is Nothing Then
                    _Instance = New ControleMatCessationDictionary()
                End If
                Return _Instance
            End SyncLock
        End Function
#End Region

    End Class
End Namespace
