Option Explicit On
Option Infer Off

Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets
Imports System.Runtime.Serialization
Imports System.Security

Namespace Elevage.Objets.GestionCheptel

    ''' <summary>
    ''' Représente un Dictionary&lt;string (IdTypeComplement), TypeComplementCheptel&gt; de types de compléments du cheptel.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class TypeComplementCheptelDictionary
        Inherits Dictionary(Of String, TypeComplementCheptel)

#Region " Private Constructor "

        ''' <summary>
        ''' Private; instances come from the public constructor or Load.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Public Constructor "

        ''' <summary>
        ''' Construire un objet Dictionnaire(Of TypeComplementCheptel).
        ''' </summary>
        ''' <param name="queryResult">Le résultat de la requête de chargement des données.</param>
        Public Sub New(ByVal queryResult As IEnumerable(Of TypeComplementCheptel))

            If queryResult Is Nothing Then
                Throw New ArgumentNullException("queryResult")
            End If

            ' Keys are IdTypeComplement under the default ordinal, case-sensitive string comparer.
            ' A duplicate identifier makes Add throw ArgumentException, and an identifier of
            ' Nothing makes it throw ArgumentNullException.
            For Each result As TypeComplementCheptel In queryResult
                MyBase.Add(result.IdTypeComplement, result)
            Next result

        End Sub

#End Region

#Region " IDeserializationCallback & ISerializable Implementations "

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#Region " Shared "

        '''<summary>
        ''' Charge tous les types de compléments nécessaires pour cette application.
        '''</summary>
        ''' <param name="orga">L'organisme d'appartenance des types de compléments.</param>
        '''<returns>Instance ainsi chargée contenant tous les types de compléments de cheptel..</returns>
        Public Shared Function Load(ByVal orga As Organisme) As TypeComplementCheptelDictionary

            ' LoadOrganisme can return Nothing, and the constructor then throws
            ' ArgumentNullException instead of returning an empty dictionary.
            Return New TypeComplementCheptelDictionary( _
                TypeComplementCheptelCollection.LoadOrganisme(orga))

        End Function

#End Region

    End Class

End Namespace
