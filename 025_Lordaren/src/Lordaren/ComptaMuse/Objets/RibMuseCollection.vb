Imports System.Collections.Generic
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization

Namespace Lordaren.ComptaMuse.Objets

    ''' <summary>
    ''' Collection d'objets <see cref="RibMuse"/>
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class RibMuseCollection

        Inherits BaseDataEntityCollection(Of RibMuse)

#Region " CONSTRUCTEURS "

        ''' <summary>
        ''' Private so instances can only be created through NewInstance.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Runtime serialisation calls this constructor signature when rebuilding the collection,
        ''' so keep it even though nothing here calls it directly.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " METHODES DE SERIALISATION "

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " METHODES DE CREATION "

        ''' <summary>
        ''' Créer un objet <see cref="RibMuseCollection"/> vide
        ''' </summary>
        ''' <returns>Objet <see cref="RibMuseCollection"/></returns>
        Public Shared Function NewInstance() As RibMuseCollection
            Return New RibMuseCollection
        End Function

        ''' <summary>
        ''' Créer un objet <see cref="RibMuseCollection"/> rempli avec le résultat de la requête
        ''' </summary>
        ''' <param name="queryResult">Enumération d'objets <see cref="RibMuse"/> à insérer dans la collection</param>
        ''' <returns><see cref="RibMuseCollection"/></returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of RibMuse)) As RibMuseCollection
            ' Both overloads start from the same empty instance, and InitializeCollection then
            ' adds the query result to it.
            Dim result As RibMuseCollection = NewInstance()
            result.InitializeCollection(queryResult)
            Return result
        End Function

#End Region

    End Class

End Namespace
