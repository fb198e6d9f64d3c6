Imports System.Runtime.Serialization

Namespace GallaTor.Objets.Editions.SqlServer

    ''' <summary>
    ''' Base of the entries of the edition history stored in SQL Server: one printed document.
    ''' Derived classes give the table, the stored procedures and the document details.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class SqlServerBaseEditHisto
        Inherits BaseEditHisto

#Region " Constructeurs "

        ''' <summary>A new entry, not yet stored.</summary>
        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>An entry read from the database.</summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>Deserialization constructor.</summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

    End Class

End Namespace
