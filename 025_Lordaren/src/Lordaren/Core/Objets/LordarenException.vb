Imports System.Runtime.Serialization

Namespace Lordaren.Core.Objets
    ''' <summary>
    ''' Exception non laisdée
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public MustInherit Class LordarenException
        Inherits Exception

#Region " New "

        ''' <summary>
        ''' Constructeur par défaut
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
            ' The class is MustInherit with protected constructors only, so callers must throw a
            ' derived type.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur spécifiant le message à afficher.
        ''' </summary>
        ''' <param name="message">Message</param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Constructeur spécifiant le message à afficher et une Exception interne
        ''' </summary>
        ''' <param name="message">Message</param>
        ''' <param name="innerException">Exception interne</param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        ''' <param name="info">Serialization info</param>
        ''' <param name="context">Streaming context</param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The class is Serializable. A derived exception needs its own constructor like this
            ' one, passing info and context on to this one.
            MyBase.New(info, context)
        End Sub

#End Region

    End Class
End Namespace
