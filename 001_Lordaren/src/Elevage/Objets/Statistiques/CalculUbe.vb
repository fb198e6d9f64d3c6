' Holds one herd's annual UBE calculation, read from a stored procedure and exposed read-only.
' BaseCalculUbe keeps the herd identifier, year and derived department. It also keeps three
' contribution amounts, bovine day counts, ovine and caprine head counts and their UBE values.
' Each field is written through a protected setter that raises change notifications around the
' write. It serializes the fields in a fixed order and validates that herd, year and department
' are set. CalculUbe maps a DataRow from stats.sp_get_CALCUL_UBE onto those setters, and its Load
' fetches that row by country code, herd number and two-digit year.
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References

Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex

Namespace Elevage.Objets.Statistiques

    ''' <summary>
    ''' Classe représentant les informations de base pour un calcul d'UBE annuel.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseCalculUbe
        Inherits EdeUpdatableDataEntity

#Region "Champs privés"

        ''' <summary>
        ''' Written only by SetNumeroCheptel, which derives _Departement from it in the same step.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _Annee As Annee
        Private _CotisationBovine As Decimal
        Private _CotisationOvine As Decimal
        Private _CotisationCaprine As Decimal
        ''' <summary>
        ''' Bovine figures are stored as day counts, while ovine and caprine figures below are head
        ''' counts.
        ''' </summary>
        Private _NbJoursVache As Integer
        Private _NbJoursMale As Integer
        Private _NbJoursGenisse As Integer
        Private _UbeVache As Decimal
        Private _UbeAutresBovins As Decimal
        Private _NbOvinsLait As Integer
        Private _NbOvinsViande As Integer
        Private _NbOvinsEngrais As Integer
        Private _UbeOvinsRepro As Decimal
        Private _UbeOvinsEngrais As Decimal
        Private _NbCaprinsLait As Integer
        Private _NbCaprinsViande As Integer
        Private _NbCaprinsEngrais As Integer
        Private _UbeCaprinsRepro As Decimal
        Private _UbeCaprinsEngrais As Decimal
        ''' <summary>
        ''' Never set on its own: it comes from the herd identifier via ToDepartement, or from the
        ''' serialized integer. Departement.None makes validation fail.
        ''' </summary>
        Private _Departement As Departement

#End Region

#Region "Constructeur de déserialization"

        ''' <summary>
        ''' Parameterless constructor for subclasses; fields stay at their defaults (Nothing, 0,
        ''' Departement's zero value) until the setters run.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Forwards the row and its position to the base entity; CalculUbe maps the columns in its
        ''' FillEntityFromDataRow override.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, ByVal bNoDatastateChangeToPersistant As Boolean)
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
        End Sub

        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the base data first, then herd and year as objects, then each number in field
        ''' order, then the department. InternalDeserializeOwnedData reads them back with matching
        ''' typed calls. A new field must go in at the same position in both methods, and its
        ''' Integer or Decimal type must match ReadOptimizedInt32 or ReadOptimizedDecimal.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteObject(_NumeroCheptel)
            writer.WriteObject(_Annee)
            writer.WriteOptimized(_CotisationBovine)
            writer.WriteOptimized(_CotisationOvine)
            writer.WriteOptimized(_CotisationCaprine)
            writer.WriteOptimized(_NbJoursVache)
            writer.WriteOptimized(_NbJoursMale)
            writer.WriteOptimized(_NbJoursGenisse)
            writer.WriteOptimized(_UbeVache)
            writer.WriteOptimized(_UbeAutresBovins)
            writer.WriteOptimized(_NbOvinsLait)
            writer.WriteOptimized(_NbOvinsViande)
            writer.WriteOptimized(_NbOvinsEngrais)
            writer.WriteOptimized(_UbeOvinsRepro)
            writer.WriteOptimized(_UbeOvinsEngrais)
            writer.WriteOptimized(_NbCaprinsLait)
            writer.WriteOptimized(_NbCaprinsViande)
            writer.WriteOptimized(_NbCaprinsEngrais)
            writer.WriteOptimized(_UbeCaprinsRepro)
            writer.WriteOptimized(_UbeCaprinsEngrais)
            ' The enum is stored as its integer value and cast back on read, so renumbering
            ' Departement changes the meaning of data already serialized.
            writer.WriteOptimized(CInt(_Departement))
        End Sub

        ''' <summary>
        ''' Reads in exactly the order InternalSerializeOwnedData writes; any mismatch shifts every
        ''' following value.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _NumeroCheptel = CType(.ReadObject(), IdentifiantCheptel)
                _Annee = CType(.ReadObject(), Annee)
                _CotisationBovine = .ReadOptimizedDecimal()
                _CotisationOvine = .ReadOptimizedDecimal()
                _CotisationCaprine = .ReadOptimizedDecimal()
                _NbJoursVache = .ReadOptimizedInt32()
                _NbJoursMale = .ReadOptimizedInt32()
                _NbJoursGenisse = .ReadOptimizedInt32()
                _UbeVache = .ReadOptimizedDecimal()
                _UbeAutresBovins = .ReadOptimizedDecimal()
                _NbOvinsLait = .ReadOptimizedInt32()
                _NbOvinsViande = .ReadOptimizedInt32()
                _NbOvinsEngrais = .ReadOptimizedInt32()
                _UbeOvinsRepro = .ReadOptimizedDecimal()
                _UbeOvinsEngrais = .ReadOptimizedDecimal()
                _NbCaprinsLait = .ReadOptimizedInt32()
                _NbCaprinsViande = .ReadOptimizedInt32()
                _NbCaprinsEngrais = .ReadOptimizedInt32()
                _UbeCaprinsRepro = .ReadOptimizedDecimal()
                _UbeCaprinsEngrais = .ReadOptimizedDecimal()
                _Departement = CType(.ReadOptimizedInt32(), Departement)
            End With
        End Sub

        ''' <summary>
        ''' The base validation runs first, and these checks only ever set Validated to False, never
        ''' back to True. They stop at the first failure, so at most one warning is shown per
        ''' validation, in this order: herd, year, department.
        ''' </summary>
        Protected Overrides Sub OnValidating(e As ValidatingEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If
            MyBase.OnValidating(e)

            ' A herd that is present but not IsValid is refused the same way as a missing one.
            If _NumeroCheptel Is Nothing OrElse Not _NumeroCheptel.IsValid Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Un numéro du cheptel doit être défini et valide pour ce calcul d'UBE !")
                e.Validated = False
                Return
            End If

            If _Annee Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Une année doit être définie pour ce calcul d'UBE !")
                e.Validated = False
                Return
            End If

            ' Since the department is derived in SetNumeroCheptel, a herd identifier that passes
            ' IsValid can still fail here if ToDepartement gives None.
            If _Departement = Departement.None Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le département doit être définie pour ce calcul d'UBE !")
                e.Validated = False
                Return
            End If
        End Sub

#Region "Propriétés publiques"

        ''' <summary>
        ''' Uses "????" when no year is set; for example, year 2023 renders as "&lt;herd&gt;
        ''' (2023)".
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Dim identifiant As String = "????"

                If _Annee IsNot Nothing Then identifiant = _Annee.Notation4Chiffres

                Return "{0} ({1})".ToFormatInvariant(_NumeroCheptel, identifiant)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Effectif calculé"
            End Get
        End Property

        Public ReadOnly Property NumeroCheptel As IdentifiantCheptel
            Get
                Return _NumeroCheptel
            End Get
        End Property

        ''' <summary>
        ''' Requires the herd to be set, since ToString is called on the field directly.
        ''' </summary>
        Public ReadOnly Property NumeroCheptelComplet As String
            Get
                Return _NumeroCheptel.ToString()
            End Get
        End Property

        Public ReadOnly Property Annee As Annee
            Get
                Return _Annee
            End Get
        End Property

        Public ReadOnly Property CotisationBovine As Decimal
            Get
                Return _CotisationBovine
            End Get
        End Property

        Public ReadOnly Property CotisationOvine As Decimal
            Get
                Return _CotisationOvine
            End Get
        End Property

        Public ReadOnly Property CotisationCaprine As Decimal
            Get
                Return _CotisationCaprine
            End Get
        End Property

        Public ReadOnly Property NombreJoursVache As Integer
            Get
                Return _NbJoursVache
            End Get
        End Property

        Public ReadOnly Property NombreJoursGenisse As Integer
            Get
                Return _NbJoursGenisse
            End Get
        End Property

        Public ReadOnly Property NombreJoursMale As Integer
            Get
                Return _NbJoursMale
            End Get
        End Property

        Public ReadOnly Property UbeVache As Decimal
            Get
                Return _UbeVache
            End Get
        End Property

        Public ReadOnly Property UbeAutresBovins As Decimal
            Get
                Return _UbeAutresBovins
            End Get
        End Property

        Public ReadOnly Property NombreOvinsLait As Integer
            Get
                Return _NbOvinsLait
            End Get
        End Property

        Public ReadOnly Property NombreOvinsViande As Integer
            Get
                Return _NbOvinsViande
            End Get
        End Property

        Public ReadOnly Property NombreOvinsEngraissement As Integer
            Get
                Return _NbOvinsEngrais
            End Get
        End Property

        Public ReadOnly Property UbeOvinsReproducteurs As Decimal
            Get
                Return _UbeOvinsRepro
            End Get
        End Property

        Public ReadOnly Property UbeOvinsEngraissement As Decimal
            Get
                Return _UbeOvinsEngrais
            End Get
        End Property

        Public ReadOnly Property NombreCaprinsLait As Integer
            Get
                Return _NbCaprinsLait
            End Get
        End Property

        Public ReadOnly Property NombreCaprinsViande As Integer
            Get
                Return _NbCaprinsViande
            End Get
        End Property

        Public ReadOnly Property NombreCaprinsEngraissement As Integer
            Get
                Return _NbCaprinsEngrais
            End Get
        End Property

        Public ReadOnly Property UbeCaprinsReproducteurs As Decimal
            Get
                Return _UbeCaprinsRepro
            End Get
        End Property

        Public ReadOnly Property UbeCaprinsEngraissement As Decimal
            Get
                Return _UbeCaprinsEngrais
            End Get
        End Property

        Public ReadOnly Property Departement As Departement
            Get
                Return _Departement
            End Get
        End Property

        Public ReadOnly Property LibelleDepartement As String
            Get
                ' Text comes from the ToDepartementString extension on the enum value.
                Return _Departement.ToDepartementString()
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Rejects Nothing, then raises change notifications for both NumeroCheptel and Departement
        ''' around the write, because the department is recomputed from the new identifier.
        ''' </summary>
        Protected Sub SetNumeroCheptel(ByVal value As IdentifiantCheptel)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            OnPropertyChanging("NumeroCheptel", "Departement")
            _NumeroCheptel = value
            _Departement = value.ToDepartement()
            OnPropertyChanged("NumeroCheptel", "Departement")
        End Sub

        ''' <summary>
        ''' Accepts Nothing without complaint; a missing year is caught only later by OnValidating.
        ''' </summary>
        Protected Sub SetAnnee(ByVal value As Annee)
            OnPropertyChanging("Annee")
            _Annee = value
            OnPropertyChanged("Annee")
        End Sub

        ''' <summary>
        ''' This and the other numeric setters apply no range check, so zero or negative values are
        ''' stored as given.
        ''' </summary>
        Protected Sub SetCotisationBovine(ByVal value As Decimal)
            OnPropertyChanging("CotisationBovine")
            _CotisationBovine = value
            OnPropertyChanged("CotisationBovine")
        End Sub

        Protected Sub SetCotisationOvine(ByVal value As Decimal)
            OnPropertyChanging("CotisationOvine")
            _CotisationOvine = value
            OnPropertyChanged("CotisationOvine")
        End Sub

        Protected Sub SetCotisationCaprine(ByVal value As Decimal)
            OnPropertyChanging("CotisationCaprine")
            _CotisationCaprine = value
            OnPropertyChanged("CotisationCaprine")
        End Sub

        Protected Sub SetNombreJoursVache(ByVal value As Integer)
            OnPropertyChanging("NombreJoursVache")
            _NbJoursVache = value
            OnPropertyChanged("NombreJoursVache")
        End Sub

        Protected Sub SetNombreJoursGenisse(ByVal value As Integer)
            OnPropertyChanging("NombreJoursGenisse")
            _NbJoursGenisse = value
            OnPropertyChanged("NombreJoursGenisse")
        End Sub

        Protected Sub SetNombreJoursMale(ByVal value As Integer)
            OnPropertyChanging("NombreJoursMale")
            _NbJoursMale = value
            OnPropertyChanged("NombreJoursMale")
        End Sub

        Protected Sub SetUbeVache(ByVal value As Decimal)
            OnPropertyChanging("UbeVache")
            _UbeVache = value
            OnPropertyChanged("UbeVache")
        End Sub

        Protected Sub SetUbeAutresBovins(ByVal value As Decimal)
            OnPropertyChanging("UbeAutresBovins")
            _UbeAutresBovins = value
            OnPropertyChanged("UbeAutresBovins")
        End Sub

        Protected Sub SetNombreOvinsLait(ByVal value As Integer)
            OnPropertyChanging("NombreOvinsLait")
            _NbOvinsLait = value
            OnPropertyChanged("NombreOvinsLait")
        End Sub

        Protected Sub SetNombreOvinsViande(ByVal value As Integer)
            OnPropertyChanging("NombreOvinsViande")
            _NbOvinsViande = value
            OnPropertyChanged("NombreOvinsViande")
        End Sub

        Protected Sub SetNombreOvinsEngraissement(ByVal value As Integer)
            OnPropertyChanging("NombreOvinsEngraissement")
            _NbOvinsEngrais = value
            OnPropertyChanged("NombreOvinsEngraissement")
        End Sub

        Protected Sub SetUbeOvinsReproducteurs(ByVal value As Decimal)
            OnPropertyChanging("UbeOvinsReproducteurs")
            _UbeOvinsRepro = value
            OnPropertyChanged("UbeOvinsReproducteurs")
        End Sub

        Protected Sub SetUbeOvinsEngraissement(ByVal value As Decimal)
            OnPropertyChanging("UbeOvinsEngraissement")
            _UbeOvinsEngrais = value
            OnPropertyChanged("UbeOvinsEngraissement")
        End Sub

        Protected Sub SetNombreCaprinsLait(ByVal value As Integer)
            OnPropertyChanging("NombreCaprinsLait")
            _NbCaprinsLait = value
            OnPropertyChanged("NombreCaprinsLait")
        End Sub

        Protected Sub SetNombreCaprinsViande(ByVal value As Integer)
            OnPropertyChanging("NombreCaprinsViande")
            _NbCaprinsViande = value
            OnPropertyChanged("NombreCaprinsViande")
        End Sub

        Protected Sub SetNombreCaprinsEngraissement(ByVal value As Integer)
            OnPropertyChanging("NombreCaprinsEngraissement")
            _NbCaprinsEngrais = value
            OnPropertyChanged("NombreCaprinsEngraissement")
        End Sub

        Protected Sub SetUbeCaprinsReproducteurs(ByVal value As Decimal)
            OnPropertyChanging("UbeCaprinsReproducteurs")
            _UbeCaprinsRepro = value
            OnPropertyChanged("UbeCaprinsReproducteurs")
        End Sub

        Protected Sub SetUbeCaprinsEngraissement(ByVal value As Decimal)
            OnPropertyChanging("UbeCaprinsEngraissement")
            _UbeCaprinsEngrais = value
            OnPropertyChanged("UbeCaprinsEngraissement")
        End Sub

    End Class

    ''' <summary>
    ''' Classe représentant un calcul UBE annuel pour un cheptel.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class CalculUbe
        Inherits BaseCalculUbe
        Implements ICopyable(Of CalculUbe)

#Region "Constructeurs"

        ''' <summary>
        ''' Only Load builds instances, always from a non-Nothing row at position 1.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#Region "Interface IClonable"

        ''' <summary>
        ''' Shadows the base Copy to return a typed copy; the cast relies on CopyCore producing a
        ''' CalculUbe.
        ''' </summary>
        Public Shadows Function Copy() As CalculUbe Implements ICopyable(Of CalculUbe).Copy
            Return DirectCast(CopyCore(), CalculUbe)
        End Function

        ''' <summary>
        ''' Re-runs the same stored procedure for the current herd and year. Both must be set,
        ''' because ReadData reads their CodePays, Numero and Notation2Chiffres.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadData(NumeroCheptel, Annee)
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Fills the entity through the protected setters, so every property raises its change
        ''' notifications. SetNumeroCheptel comes first so the department is derived from CpCheptel
        ''' and NumCheptel. Each CType on a DBNull column throws InvalidCastException, so every
        ''' column read here must be non-null in the procedure's result.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            SetNumeroCheptel(New IdentifiantCheptel(dRow("CpCheptel").ToString(), dRow("NumCheptel").ToString()))
            ' The year is built from the CdAnnee column text by the Annee constructor.
            SetAnnee(New Annee(dRow("CdAnnee").ToString()))
            SetCotisationBovine(CType(dRow("CotisationBovine"), Decimal))
            SetCotisationOvine(CType(dRow("CotisationOvine"), Decimal))
            SetCotisationCaprine(CType(dRow("CotisationCaprine"), Decimal))
            SetNombreJoursVache(CType(dRow("NbJoursVache"), Integer))
            SetNombreJoursMale(CType(dRow("NbJoursMale"), Integer))
            SetNombreJoursGenisse(CType(dRow("NbJoursGenisse"), Integer))
            SetUbeVache(CType(dRow("UbeVache"), Decimal))
            SetUbeAutresBovins(CType(dRow("UbeAutresBovins"), Decimal))
            SetNombreOvinsLait(CType(dRow("NbOvinsLait"), Integer))
            SetNombreOvinsViande(CType(dRow("NbOvinsViande"), Integer))
            SetNombreOvinsEngraissement(CType(dRow("NbOvinsEngrais"), Integer))
            SetUbeOvinsReproducteurs(CType(dRow("UbeOvinsRepro"), Decimal))
            SetUbeOvinsEngraissement(CType(dRow("UbeOvinsEngrais"), Decimal))
            SetNombreCaprinsLait(CType(dRow("NbCaprinsLait"), Integer))
            SetNombreCaprinsViande(CType(dRow("NbCaprinsViande"), Integer))
            SetNombreCaprinsEngraissement(CType(dRow("NbCaprinsEngrais"), Integer))
            SetUbeCaprinsReproducteurs(CType(dRow("UbeCaprinsRepro"), Decimal))
            SetUbeCaprinsEngraissement(CType(dRow("UbeCaprinsEngrais"), Decimal))
        End Sub

#Region "Propriétés publiques"

        ''' <summary>
        ''' Unlike the base version, this calls NumeroCheptel.ToString() explicitly, so it requires
        ''' a herd to be set.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Dim identifiant As String = "????"

                If Annee IsNot Nothing Then identifiant = Annee.Notation4Chiffres

                Return "{0} ({1})".ToFormatInvariant(NumeroCheptel.ToString(), identifiant)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Effectif calculé"
            End Get
        End Property

#End Region

#Region "Méthodes de lecture de la base"

        ''' <summary>
        ''' The procedure takes the country code and number of the herd, plus the year in two-digit
        ''' notation. GetDataRow returns the single matching row, which Load treats as absent when
        ''' Nothing.
        ''' </summary>
        Private Shared Function ReadData(ByVal identifiant As IdentifiantCheptel, ByVal an As Annee) As DataRow
            Return EdeDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure,
                                                          "stats.sp_get_CALCUL_UBE",
                                                          New SqlParameter("@CpCheptel", identifiant.CodePays),
                                                          New SqlParameter("@NumCheptel", identifiant.Numero),
                                                          New SqlParameter("@CdAnnee", an.Notation2Chiffres))
        End Function

        ''' <summary>
        ''' Checks its own arguments, then delegates with the herd identifier taken from the
        ''' Cheptel.
        ''' </summary>
        Public Shared Function Load(ByVal chept As Cheptel, ByVal an As Annee) As CalculUbe
            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If
            If an Is Nothing Then
                Throw New ArgumentNullException("an")
            End If

            Return Load(chept.NumeroCheptel, an)
        End Function

        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal an As Annee) As CalculUbe
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If
            If an Is Nothing Then
                Throw New ArgumentNullException("an")
            End If

            ' A Nothing row means no calculation exists for this herd and year; Load then returns
            ' Nothing, so callers must check the result.
            Dim dt As DataRow = ReadData(numeroCheptel, an)

            If dt IsNot Nothing Then
                Return New CalculUbe(dt, 1)
            Else
                Return Nothing
            End If
        End Function

#End Region

    End Class

End Namespace
