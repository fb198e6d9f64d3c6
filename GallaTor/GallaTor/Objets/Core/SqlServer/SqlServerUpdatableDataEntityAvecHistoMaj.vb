Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer

Namespace GallaTor.Objets.Core.SqlServer

    ''' <summary>
    ''' Entité SQL Server dont la table garde l'historique de mise à jour de chaque ligne : date et
    ''' utilisateur de création (DCRE, UCRE) et de dernière modification (DMAJ, UMAJ). Les classes
    ''' dérivées appellent MyBase.FillEntityFromDataRow pour les relire.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class SqlServerUpdatableDataEntityAvecHistoMaj
        Inherits SqlServerUpdatableDataEntity

        ''' <summary>
        ''' The history fields have no initialisers. A new entity keeps Date's default value (year
        ''' 1) and Nothing for the users until a row or deserialization fills them.
        ''' </summary>
        Private _DateCreation As Date
        Private _UserCreation As String
        Private _DateMaj As Date
        Private _UserMaj As String

#Region " Constructeurs "
        Protected Sub New()
            MyBase.New()
        End Sub

        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Sérialisation "
        ''' <summary>
        ''' The base fields are written first, then the four history values in the order creation
        ''' date, creation user, update date, update user. A derived class writes its own fields
        ''' after these.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_DateCreation)
            writer.WriteOptimized(_UserCreation)
            writer.WriteOptimized(_DateMaj)
            writer.WriteOptimized(_UserMaj)
        End Sub

        ''' <summary>
        ''' The values must be read in the same order, with readers that match the WriteOptimized
        ''' calls (date, string, date, string). Any change in order misaligns every later read,
        ''' including a derived class's fields.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            _DateCreation = reader.ReadOptimizedDateTime()
            _UserCreation = reader.ReadOptimizedString()
            _DateMaj = reader.ReadOptimizedDateTime()
            _UserMaj = reader.ReadOptimizedString()
        End Sub
#End Region

#Region " Historique "
        ''' <summary>
        ''' Relit les colonnes d'historique que la ligne contient (une colonne absente ou nulle
        ''' laisse la valeur par défaut).
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' A null row throws before any history field is touched.
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
            ' Only these four history columns are read here; the other columns of the row are not
            ' read in this method.
            Dim columns As DataColumnCollection = dRow.Table.Columns
            ' Each column is checked first for presence, then for DBNull. A query without UCRE, or
            ' with a NULL DMAJ, leaves that field at its previous value, not only at the default.
            ' CDate throws if a present value is not a date.
            If columns.Contains("DCRE") AndAlso Not dRow.IsNull("DCRE") Then _DateCreation = CDate(dRow("DCRE"))
            ' ToString keeps the user as text whatever the type of the column.
            If columns.Contains("UCRE") AndAlso Not dRow.IsNull("UCRE") Then _UserCreation = dRow("UCRE").ToString()
            If columns.Contains("DMAJ") AndAlso Not dRow.IsNull("DMAJ") Then _DateMaj = CDate(dRow("DMAJ"))
            If columns.Contains("UMAJ") AndAlso Not dRow.IsNull("UMAJ") Then _UserMaj = dRow("UMAJ").ToString()
        End Sub

        ''' <summary>
        ''' These values are the ones last read from a row or deserialized. Saving through this
        ''' class does not update them.
        ''' </summary>
        Public ReadOnly Property DateCreation() As Date
            Get
                Return _DateCreation
            End Get
        End Property

        Public ReadOnly Property UserCreation() As String
            Get
                Return _UserCreation
            End Get
        End Property

        Public ReadOnly Property DateMaj() As Date
            Get
                Return _DateMaj
            End Get
        End Property

        Public ReadOnly Property UserMaj() As String
            Get
                Return _UserMaj
            End Get
        End Property
#End Region

    End Class

End Namespace
