Imports System.Collections.Generic
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization

Namespace Lordaren.ComptaMuse.Objets

    ''' <summary>
    ''' Collection de <see cref="TiersExterneMuse"/>
    ''' </summary>

    <Serializable()>
    Public NotInheritable Class TiersExterneMuseCollection

        Inherits BaseDataEntityCollection(Of TiersExterneMuse)

#Region "CONSTRUCTEURS"

        ''' <summary>
        ''' Private so instances can only be created through NewInstance.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Runtime serialisation calls this constructor signature when rebuilding the collection,
        ''' so it must be kept.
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

#Region "METHODES DE CREATION"

        ''' <summary>
        ''' Créer un objet <see cref="TiersExterneMuseCollection"/> vide
        ''' </summary>
        ''' <returns>Objet <see cref="TiersExterneMuseCollection"/></returns>
        Public Shared Function NewInstance() As TiersExterneMuseCollection
            Return New TiersExterneMuseCollection
        End Function

        ''' <summary>
        ''' Créer un objet <see cref="TiersExterneMuseCollection"/> rempli avec le résultat de la requête
        ''' </summary>
        ''' <param name="queryResult">Enumération d'objets <see cref="TiersExterneMuse"/> à insérer dans la collection</param>
        ''' <returns><see cref="TiersExterneMuseCollection"/></returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of TiersExterneMuse)) As TiersExterneMuseCollection
            ' Both overloads start from the same empty instance, and InitializeCollection then
            ' adds the query result to it.
            Dim result As TiersExterneMuseCollection = NewInstance()
            result.InitializeCollection(queryResult)

            Return result
        End Function

#End Region

    End Class

End Namespace
