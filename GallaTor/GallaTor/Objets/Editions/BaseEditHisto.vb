Imports System.Runtime.Serialization

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Base of the documents of the edition history: the model a document was printed from,
    ''' its recipient (<see cref="CodeExterne"/>), the object it was printed for
    ''' (<see cref="ExternalLink"/>) and its printings (<see cref="Suivis"/>, loaded by the
    ''' derived classes). Stored in SQL Server.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseEditHisto
        Inherits GallaTor.Objets.Core.SqlServer.SqlServerUpdatableDataEntity
        Implements IEditHisto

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

#Region " Champs "

        ' Read by the derived classes from their rows.
        Protected _CodeExterne As String = String.Empty
        Protected _CodeModele As Integer
        Protected _TypeEdition As ModeEdition
        Private _ExternalLink As BaseEditLinkedObject
        ' The printings (a collection of the derived class), loaded by LoadRelatedSuivis.
        Private _Suivis As Object
        Private _LoadedSuivis As Boolean
        <NonSerialized()>
        Private _LoadingSuiviEncours As Boolean

#End Region

#Region " Sérialisation "

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_CodeExterne)
            writer.WriteOptimized(_CodeModele)
            writer.WriteOptimized(CInt(_TypeEdition))
            writer.WriteObject(_ExternalLink)
            writer.Write(_LoadedSuivis)
            writer.WriteObject(_Suivis)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            _CodeExterne = reader.ReadOptimizedString()
            _CodeModele = reader.ReadOptimizedInt32()
            _TypeEdition = CType(reader.ReadOptimizedInt32(), ModeEdition)
            _ExternalLink = DirectCast(reader.ReadObject(), BaseEditLinkedObject)
            _LoadedSuivis = reader.ReadBoolean()
            _Suivis = reader.ReadObject()
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>Identifier of the document in the history, -1 until it is stored.</summary>
        Public ReadOnly Property Id As Integer Implements IEditHisto.Id
            Get
                If DatabasePrimaryKeyValue Is Nothing Then Return -1
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>Same as <see cref="Id"/>, the key the printings refer to.</summary>
        Public ReadOnly Property CodeEditHisto As Integer
            Get
                Return Id
            End Get
        End Property

        ''' <summary>Code of the recipient (third party, herd...) in the application.</summary>
        Public Overridable Property CodeExterne As String
            Get
                Return _CodeExterne
            End Get
            Set(ByVal value As String)
                If String.Equals(_CodeExterne, value) Then Return
                OnPropertyChanging("CodeExterne")
                _CodeExterne = value
                OnPropertyChanged("CodeExterne")
            End Set
        End Property

        ''' <summary>Code of the model the document was printed from.</summary>
        Public Property CodeModele As Integer
            Get
                Return _CodeModele
            End Get
            Set(ByVal value As Integer)
                If _CodeModele = value Then Return
                OnPropertyChanging("CodeModele", "Modele")
                _CodeModele = value
                OnPropertyChanged("CodeModele", "Modele")
            End Set
        End Property

        ''' <summary>How the document was printed.</summary>
        Public Property TypeEdition As ModeEdition
            Get
                Return _TypeEdition
            End Get
            Set(ByVal value As ModeEdition)
                If _TypeEdition = value Then Return
                OnPropertyChanging("TypeEdition")
                _TypeEdition = value
                OnPropertyChanged("TypeEdition")
            End Set
        End Property

        ''' <summary>The object the document was printed for.</summary>
        Public Property ExternalLink As BaseEditLinkedObject
            Get
                Return _ExternalLink
            End Get
            Set(ByVal value As BaseEditLinkedObject)
                If _ExternalLink Is value Then Return
                OnPropertyChanging("ExternalLink")
                _ExternalLink = value
                OnPropertyChanged("ExternalLink")
            End Set
        End Property

        ''' <summary>The model the document was printed from (see <see cref="GiveModele"/>).</summary>
        Public ReadOnly Property Modele As BaseModeleEdition
            Get
                Return GiveModele(_CodeModele)
            End Get
        End Property

        ''' <summary>The printings of the document by rank, loaded on first use.</summary>
        Public ReadOnly Property Suivis As IReadOnlyList(Of IEditHistoSuivi) Implements IEditHisto.Suivis
            Get
                LoadRelatedSuivis()
                Return DirectCast(_Suivis, IReadOnlyList(Of IEditHistoSuivi))
            End Get
        End Property

        Public ReadOnly Property LoadedSuivis As Boolean
            Get
                Return _LoadedSuivis
            End Get
        End Property

        Protected ReadOnly Property LoadingSuiviEncours As Boolean
            Get
                Return _LoadingSuiviEncours
            End Get
        End Property

#End Region

#Region " Suivis "

        ''' <summary>
        ''' Loads the printings of the document if they are not loaded yet: between
        ''' <see cref="BeginLoadingSuivi"/> and <see cref="EndLoadingSuivi"/>, the derived class
        ''' gives its collection to <see cref="InternalSetSuivis"/>.
        ''' </summary>
        Protected MustOverride Sub LoadRelatedSuivis()

        ''' <summary>
        ''' The model of code <paramref name="idModele"/>, from the catalogue of the application.
        ''' </summary>
        Protected MustOverride Function GiveModele(ByVal idModele As Integer) As BaseModeleEdition

        Protected Sub BeginLoadingSuivi()
            _LoadingSuiviEncours = True
        End Sub

        Protected Sub EndLoadingSuivi()
            _LoadingSuiviEncours = False
            _LoadedSuivis = True
        End Sub

        ''' <summary>
        ''' Sets the collection of printings: a list of entities implementing
        ''' <see cref="IEditHistoSuivi"/>.
        ''' </summary>
        Protected Sub InternalSetSuivis(ByVal value As Object)
            If value IsNot Nothing AndAlso Not TypeOf value Is IReadOnlyList(Of IEditHistoSuivi) Then
                Throw New ArgumentException("Les suivis d'une édition historisée doivent être une liste de <IEditHistoSuivi>.", "value")
            End If
            _Suivis = value
        End Sub

        ''' <summary>Adds a printing to the document; it is stored with the document.</summary>
        Public Sub AddSuivi(ByVal suivi As IEditHistoSuivi) Implements IEditHisto.AddSuivi
            If suivi Is Nothing Then Throw New ArgumentNullException("suivi")
            LoadRelatedSuivis()
            DirectCast(_Suivis, IList).Add(suivi)
        End Sub

        ''' <summary>
        ''' Removes the printing of rank <paramref name="rang"/> and stores the document with its
        ''' printings. False if there is no such printing or the storing fails.
        ''' </summary>
        Public Function DeleteSuivi(ByVal rang As Byte) As Boolean
            LoadRelatedSuivis()
            Dim suivi As IEditHistoSuivi = Suivis.FirstOrDefault(Function(s) s.Rang = rang)
            If suivi Is Nothing Then Return False
            DirectCast(_Suivis, IList).Remove(suivi)
            If DataState = GallaTor.Objets.Core.DataState.Unchanged Then OnPropertyChanged("Suivis")
            Return SaveToDatabase()
        End Function

        ''' <summary>
        ''' The derived classes read their columns after calling this base, which reads none.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        End Sub

#End Region

    End Class

End Namespace
