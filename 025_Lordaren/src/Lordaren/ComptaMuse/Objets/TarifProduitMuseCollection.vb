Imports System.Collections.Generic
Imports System.Linq
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization

Namespace Lordaren.ComptaMuse.Objets

    ''' <summary>
    ''' Collection d'objets <see cref="TarifProduitMuse"/>
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class TarifProduitMuseCollection

        Inherits BaseEntityCollection(Of TarifProduitMuse)

#Region " CONSTRUCTEURS "

        ''' <summary>
        ''' Private so instances can only be created through NewInstance.
        ''' </summary>
        Private Sub New()
        End Sub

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

#Region " METHODES METIER "

        ''' <summary>
        ''' Retourne le tarif pour la date donnée.
        ''' On prend le tarif en cours au <paramref name="dtRech"/>
        ''' </summary>
        ''' <param name="dtRech">Date pour laquelle on veut le tarif</param>
        ''' <returns>Tarif en cours à la date donnée</returns>
        Public Function GetTarif(ByVal dtRech As Date) As TarifProduitMuse

            ' An empty collection returns Nothing without sorting.
            If Me.Count = 0 Then Return Nothing

            ' The tariff with the latest start on or before dtRech wins. DateFin is not checked,
            ' so a tariff past its end date is still returned if no later one has started.
            ' OrderByDescending is stable, so equal start dates keep their collection order.
            For Each tarif As TarifProduitMuse In Items.OrderByDescending(Function(ta) ta.DateDebut)
                If tarif.DateDebut <= dtRech Then Return tarif
            Next

            ' Reached only when dtRech is earlier than every start date.
            Return Nothing

        End Function

#End Region

#Region " METHODES DE CREATION "

        ''' <summary>
        ''' Créer un objet <see cref="TarifProduitMuseCollection"/> vide
        ''' </summary>
        ''' <returns>Objet <see cref="TarifProduitMuseCollection"/></returns>
        Public Shared Function NewInstance() As TarifProduitMuseCollection
            Return New TarifProduitMuseCollection
        End Function

        ''' <summary>
        ''' Créer un objet <see cref="TarifProduitMuseCollection"/> rempli avec le résultat de la requête
        ''' </summary>
        ''' <param name="queryResult">Enumération d'objets <see cref="TarifProduitMuse"/> à insérer dans la collection</param>
        ''' <returns><see cref="TarifProduitMuseCollection"/></returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of TarifProduitMuse)) As TarifProduitMuseCollection
            Dim result As TarifProduitMuseCollection = NewInstance()
            result.InitializeCollection(queryResult)
            Return result
        End Function

#End Region

    End Class

End Namespace
