Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core.SqlServer

Namespace GallaTor.Objets.Editions.SqlServer

    ''' <summary>
    ''' Base of the printings (ranks) of a document of the history stored in SQL Server. Derived
    ''' classes give the stored procedures and read the highest rank of their document
    ''' (<see cref="LoadRangMaximum"/>).
    ''' </summary>
    <Serializable()>
    Public MustInherit Class SqlServerBaseEditHistoSuivi
        Inherits SqlServerUpdatableDataEntity
        Implements IEditHistoSuivi

#Region " Champs "
        Private _CodeEditHisto As Integer
        Private _Rang As Byte
        Private _DateHeureEdition As Date
        Private _SuiviReponse As Boolean
        Private _CodeReponse As String
        Private _DateReponse As Date
        ' Highest rank of the document, read once from the database.
        <NonSerialized()>
        Private _RangMaximum As Byte
        <NonSerialized()>
        Private _Loaded_RangMaximum As Boolean
#End Region

#Region " Constructeurs "
        Protected Sub New()
            MyBase.New()
            _CodeReponse = String.Empty
        End Sub

        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Sérialisation "
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_CodeEditHisto)
            writer.Write(_Rang)
            writer.Write(_DateHeureEdition)
            writer.Write(_SuiviReponse)
            writer.WriteOptimized(_CodeReponse)
            writer.Write(_DateReponse)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            _CodeEditHisto = reader.ReadOptimizedInt32()
            _Rang = reader.ReadByte()
            _DateHeureEdition = reader.ReadDateTime()
            _SuiviReponse = reader.ReadBoolean()
            _CodeReponse = reader.ReadOptimizedString()
            _DateReponse = reader.ReadDateTime()
        End Sub
#End Region

#Region " Propriétés "
        Public Property CodeEditHisto As Integer Implements IEditHistoSuivi.CodeEditHisto
            Get
                Return _CodeEditHisto
            End Get
            Set(ByVal value As Integer)
                If _CodeEditHisto = value Then Return
                OnPropertyChanging("CodeEditHisto")
                _CodeEditHisto = value
                _Loaded_RangMaximum = False
                OnPropertyChanged("CodeEditHisto")
            End Set
        End Property

        Public Property Rang As Byte Implements IEditHistoSuivi.Rang
            Get
                Return _Rang
            End Get
            Set(ByVal value As Byte)
                If _Rang = value Then Return
                OnPropertyChanging("Rang", "EstDernierRang")
                _Rang = value
                OnPropertyChanged("Rang", "EstDernierRang")
            End Set
        End Property

        Public Property DateHeureEdition As Date Implements IEditHistoSuivi.DateHeureEdition
            Get
                Return _DateHeureEdition
            End Get
            Set(ByVal value As Date)
                If _DateHeureEdition = value Then Return
                OnPropertyChanging("DateHeureEdition")
                _DateHeureEdition = value
                OnPropertyChanged("DateHeureEdition")
            End Set
        End Property

        Public Property SuiviReponse As Boolean Implements IEditHistoSuivi.SuiviReponse
            Get
                Return _SuiviReponse
            End Get
            Set(ByVal value As Boolean)
                If _SuiviReponse = value Then Return
                OnPropertyChanging("SuiviReponse")
                _SuiviReponse = value
                OnPropertyChanged("SuiviReponse")
            End Set
        End Property

        Public Property CodeReponse As String Implements IEditHistoSuivi.CodeReponse
            Get
                Return _CodeReponse
            End Get
            Set(ByVal value As String)
                If String.Equals(_CodeReponse, value) Then Return
                OnPropertyChanging("CodeReponse", "HasReponse")
                _CodeReponse = value
                OnPropertyChanged("CodeReponse", "HasReponse")
            End Set
        End Property

        Public Property DateReponse As Date Implements IEditHistoSuivi.DateReponse
            Get
                Return _DateReponse
            End Get
            Set(ByVal value As Date)
                If _DateReponse = value Then Return
                OnPropertyChanging("DateReponse")
                _DateReponse = value
                OnPropertyChanged("DateReponse")
            End Set
        End Property

        ''' <summary>Whether an answer (or a reminder) was recorded for this printing.</summary>
        Public ReadOnly Property HasReponse As Boolean
            Get
                Return Not String.IsNullOrEmpty(_CodeReponse)
            End Get
        End Property

        ''' <summary>Highest rank stored for the document of this printing.</summary>
        Public ReadOnly Property RangMaximum As Byte
            Get
                If Not _Loaded_RangMaximum Then
                    _RangMaximum = LoadRangMaximum()
                    _Loaded_RangMaximum = True
                End If
                Return _RangMaximum
            End Get
        End Property

        ''' <summary>Whether this printing is the last one of its document.</summary>
        Public ReadOnly Property EstDernierRang As Boolean
            Get
                Return _Rang >= RangMaximum
            End Get
        End Property
#End Region

#Region " Identité "
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0} - Rang:{1}", _CodeEditHisto, _Rang)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Suivi d'édition historisée"
            End Get
        End Property
#End Region

#Region " Méthodes "
        ''' <summary>
        ''' The derived classes read their columns after calling this base, which reads none.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        End Sub

        ''' <summary>Reads the highest rank stored for the document (<see cref="CodeEditHisto"/>).</summary>
        Protected MustOverride Function LoadRangMaximum() As Byte

        ''' <summary>The highest rank is read again on next use (ranks were added or removed).</summary>
        Public Sub ForceReloadRangMaximum()
            _Loaded_RangMaximum = False
        End Sub

        ''' <summary>
        ''' Cancels the reminder recorded on this printing (once the reminder printed after it is
        ''' removed): no answer any more, and the printing waits for one again.
        ''' </summary>
        Public Sub AnnulerRelanceReponseEditionSuivie()
            CodeReponse = String.Empty
            DateReponse = Date.MinValue
            SuiviReponse = True
        End Sub

        ''' <summary>
        ''' Cancels the reminder recorded on this printing (once the reminder printed after it is
        ''' removed): no answer any more, and the printing is no longer followed.
        ''' </summary>
        Public Sub AnnulerRelanceReponseEdition()
            CodeReponse = String.Empty
            DateReponse = Date.MinValue
            SuiviReponse = False
        End Sub
#End Region

    End Class

End Namespace
