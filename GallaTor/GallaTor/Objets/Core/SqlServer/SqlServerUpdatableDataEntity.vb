Imports System.Runtime.Serialization
Imports GallaTor.Data.SqlServer

Namespace GallaTor.Objets.Core.SqlServer

    ''' <summary>
    ''' Entité enregistrée dans SQL Server : chaque valeur de paramètre passe par
    ''' SqlServerWorker.FillParameter, comme pour les autres accès SQL Server.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class SqlServerUpdatableDataEntity
        Inherits UpdatableDataEntity

#Region " Constructeurs "
        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Passes the row and its position straight through; the UpdatableDataEntity constructor
        ''' then grants add, modify and delete rights.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Forwards the flag unchanged to UpdatableDataEntity, which passes it on to its own base
        ''' and then grants the rights.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, ByVal bNoDatastateChangeToPersistant As Boolean)
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
        End Sub

        ''' <summary>
        ''' Derived serializable classes must chain to this constructor so that SerializableObject
        ''' keeps the byte array until OnDeserialization reads the fields back.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Paramètres "
        ''' <summary>
        ''' NotOverridable keeps this conversion fixed: subclasses cannot change how SqlServerWorker
        ''' turns values into parameter values, whether for a command or for a save.
        ''' </summary>
        Protected NotOverridable Overrides Function FillParameter(ByVal valeur As String) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function

        Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Boolean) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function

        Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Byte) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function

        ''' <summary>
        ''' The Int16 is widened with CInt and handed to the Integer overload, so for example 7S is
        ''' sent as 7 As Integer; the result is the same as for an Int32 value.
        ''' </summary>
        Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Int16) As Object
            Return SqlServerWorker.FillParameter(CInt(valeur))
        End Function

        Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Int32) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function

        Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Int64) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function

        Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Single) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function

        Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Double) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function

        Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Decimal) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function

        ''' <summary>
        ''' Dates go through SqlServerWorker like every other type here, so whatever rule it applies
        ''' to them also holds for the saves of these entities.
        ''' </summary>
        Protected NotOverridable Overrides Function FillParameter(ByVal valeur As DateTime) As Object
            Return SqlServerWorker.FillParameter(valeur)
        End Function
#End Region

    End Class

End Namespace
