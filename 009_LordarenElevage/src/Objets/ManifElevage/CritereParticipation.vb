' Holds one participation criterion for an event: an event id plus optional conditions on race,
' category, lactation number, age range, TB and TA minima, milk minimum, first-calving age range
' and best-control milk minimum. An instance is filled from a data row read by stored procedure,
' checked by OnValidating, and saved through a single stored procedure whose mode selects the
' action. The fast serializer writes the fields in a fixed order that the deserializer must read
' back in exactly the same order. For every numeric condition, zero means "no condition": labels
' show it as empty and validation treats it as absent. The companion collection loads every
' criterion of one Evenement.
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Objets.Belterex
Imports Microsoft.Data.SqlClient

Namespace Objets.ManifElevage

    ''' <summary>
    ''' Sealed entity that supports both standard .NET serialization (the info/context constructor
    ''' and GetObjectData) and the GallaTor fast serializer (the
    ''' InternalSerialize/InternalDeserialize overrides).
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class CritereParticipation
        Inherits EdeUpdatableDataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of CritereParticipation)


#Region " Champs privés "

        Private _CdEvenement As Integer
        Private _Commentaire As String
        ''' <summary>
        ''' Raw race code; through CodeRace it only ever takes codes that Race.RaceExists accepts,
        ''' but FillEntityFromDataRow copies whatever the row holds.
        ''' </summary>
        Private _CodeRace As String
        ''' <summary>
        ''' Raw category code; the CodeCategorie setter only accepts codes found in the
        ''' CategorieBovinPresente dictionary.
        ''' </summary>
        Private _CodeCategorie As String
        ''' <summary>
        ''' Lactation number as Short, so the fast serializer uses its Int16 overloads; 0 means no
        ''' lactation condition.
        ''' </summary>
        Private _NumLact As Short
        ''' <summary>
        ''' Age bounds; 0 means the bound is open, and the min/max comparison in OnValidating only
        ''' runs when both are non-zero.
        ''' </summary>
        Private _AgeMinimum As Integer
        Private _AgeMaximum As Integer
        ''' <summary>
        ''' TB and TA minima go to the database as decimal(3,1), so they must fit within 99.9 with
        ''' one decimal digit.
        ''' </summary>
        Private _TbMinimum As Decimal
        Private _TaMinimum As Decimal
        Private _LaitMinimum As Integer
        ''' <summary>
        ''' First-calving age bounds, with the same zero-means-open rule and the same ordering check
        ''' as the age bounds.
        ''' </summary>
        Private _AgePremVelageMinimum As Integer
        Private _AgePremVelageMaximum As Integer
        ''' <summary>
        ''' Best-control milk minimum, also sent as decimal(3,1).
        ''' </summary>
        Private _LaitMeilleurControleMin As Decimal

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Creates an unsaved criterion; IdCritParticipation only gets a value after a successful
        ''' insert sets the primary key.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur à partir d'une ligne de données
        ''' </summary>
        ''' <param name="dRow"> Ligne de données </param>
        ''' <param name="rowPosition"> Position de la ligne </param>
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            ' Used by Load with rowPosition 1 to build an entity from a single row returned by
            ' ReadData.
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur protégé pour la désérialisation
        ''' </summary>
        ''' <param name="info"> Information de sérialisation </param>
        ''' <param name="context"> Contexte de sérialisation </param>
        Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            ' Deserialization constructor; all state restoration is done by the base class.
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Sérialisation "

        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            ' Adds nothing to the base implementation; the fields of this class travel through
            ' InternalSerializeOwnedData instead.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes this class's fields after the base class data; InternalDeserializeOwnedData must
        ''' read them back with the same order and types.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)

            ' The null check comes before the base call, so a missing writer fails here instead of
            ' inside the base class.
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            ' Base data is written first because the reader's base call consumes it first.
            MyBase.InternalSerializeOwnedData(writer, context)

            With (writer)
                ' Thirteen fields follow. Adding, removing or reordering one here without the same
                ' change in InternalDeserializeOwnedData shifts every later read.
                .WriteOptimized(_CdEvenement)
                .WriteOptimized(_Commentaire)
                .WriteOptimized(_CodeRace)
                .WriteOptimized(_CodeCategorie)
                ' _NumLact is Short, so the Int16 overload is chosen here, and the reader matches
                ' it with ReadOptimizedInt16.
                .WriteOptimized(_NumLact)
                .WriteOptimized(_AgeMinimum)
                .WriteOptimized(_AgeMaximum)
                .WriteOptimized(_TbMinimum)
                .WriteOptimized(_TaMinimum)
                .WriteOptimized(_LaitMinimum)
                .WriteOptimized(_AgePremVelageMinimum)
                .WriteOptimized(_AgePremVelageMaximum)
                .WriteOptimized(_LaitMeilleurControleMin)
            End With

        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: the base data first, then the thirteen fields in
        ''' write order.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException(NameOf(reader))

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Each read must match the type of the value written at the same position, for
                ' example Int32 for _CdEvenement and String for _Commentaire.
                _CdEvenement = .ReadOptimizedInt32()
                _Commentaire = .ReadOptimizedString()
                _CodeRace = .ReadOptimizedString()
                _CodeCategorie = .ReadOptimizedString()
                ' Reads Int16 to match the Short written for _NumLact.
                _NumLact = .ReadOptimizedInt16()
                _AgeMinimum = .ReadOptimizedInt32()
                _AgeMaximum = .ReadOptimizedInt32()
                _TbMinimum = .ReadOptimizedDecimal()
                _TaMinimum = .ReadOptimizedDecimal()
                _LaitMinimum = .ReadOptimizedInt32()
                _AgePremVelageMinimum = .ReadOptimizedInt32()
                _AgePremVelageMaximum = .ReadOptimizedInt32()
                _LaitMeilleurControleMin = .ReadOptimizedDecimal()
            End With

        End Sub

#End Region

#Region " Copie de l'objet "

        ''' <summary>
        ''' Retourne une copie de l'objet
        ''' </summary>
        ''' <returns> CritereParticipation </returns>
        Public Shadows Function Copy() As CritereParticipation Implements GallaTor.Objets.Core.ICopyable(Of CritereParticipation).Copy
            ' CopyCore builds the copy; the cast is valid because the class is sealed.
            Return CType(Me.CopyCore(), CritereParticipation)
        End Function

#End Region

#Region " Méthodes d'accès aux données "

        ''' <summary>
        ''' Rereads the current row from the database using the stored primary key.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadData(IdCritParticipation)
            End Get
        End Property

        ''' <summary>
        ''' Enregistrement par ede.Action_MANELV_CRIT_PARTICIPATION ; une insertion relit l'IdCritPart créé.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(mode As String) As Boolean
            ' InputOutput parameter. On insert it carries DBNull so the procedure creates the id
            ' and returns it; in any other mode it carries the existing id.
            Dim pIdCritPart As New SqlParameter("@IdCritPart", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdCritParticipation))}
            ' Every condition is sent, including zero values. The procedure receives the mode in
            ' @MODE, and ProcessEntityWithUpdateResults turns the ExecuteNonQuery result into the
            ' success flag.
            Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "ede.Action_MANELV_CRIT_PARTICIPATION",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdCritPart,
                New SqlParameter("@CdEvenement", SqlDbType.Int) With {.Value = FillParameter(_CdEvenement)},
                New SqlParameter("@Commentaire", SqlDbType.VarChar, 250) With {.Value = FillParameter(_Commentaire)},
                New SqlParameter("@Race", SqlDbType.VarChar, 2) With {.Value = FillParameter(_CodeRace)},
                New SqlParameter("@Categorie", SqlDbType.VarChar, 2) With {.Value = FillParameter(_CodeCategorie)},
                New SqlParameter("@NumLact", SqlDbType.SmallInt) With {.Value = FillParameter(_NumLact)},
                New SqlParameter("@AgeMinimum", SqlDbType.Int) With {.Value = FillParameter(_AgeMinimum)},
                New SqlParameter("@AgeMaximum", SqlDbType.Int) With {.Value = FillParameter(_AgeMaximum)},
                New SqlParameter("@TbMinimum", SqlDbType.Decimal) With {.Precision = 3, .Scale = 1, .Value = FillParameter(_TbMinimum)},
                New SqlParameter("@TaMinimum", SqlDbType.Decimal) With {.Precision = 3, .Scale = 1, .Value = FillParameter(_TaMinimum)},
                New SqlParameter("@LaitMinimum", SqlDbType.Int) With {.Value = FillParameter(_LaitMinimum)},
                New SqlParameter("@AgePremVelageMinimum", SqlDbType.Int) With {.Value = FillParameter(_AgePremVelageMinimum)},
                New SqlParameter("@AgePremVelageMaximum", SqlDbType.Int) With {.Value = FillParameter(_AgePremVelageMaximum)},
                New SqlParameter("@LaitMeilleurControleMin", SqlDbType.Decimal) With {.Precision = 3, .Scale = 1, .Value = FillParameter(_LaitMeilleurControleMin)}))
            ' After a successful insert, the id returned in @IdCritPart becomes the entity's
            ' primary key, so that IdCritParticipation and ReloadDataRow work from then on.
            If ok AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdCritPart.Value))
            Return ok
        End Function

#End Region

#Region " Validation de l'objet "

        ''' <summary>
        ''' Copies one row into the fields. Column names such as Race and Categorie differ from the
        ''' field names and must match the procedure's result set.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException(NameOf(dRow))
            ' The IdCritPart column is read directly as an integer, so it must never be null.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdCritPart")))
            _CdEvenement = CInt(dRow("CdEvenement"))
            ' A null comment becomes an empty string, while Race and Categorie are read with
            ' ToString, so a DBNull in those columns also gives an empty string.
            _Commentaire = If(dRow.IsNull("Commentaire"), String.Empty, dRow("Commentaire").ToString)
            _CodeRace = dRow("Race").ToString
            _CodeCategorie = dRow("Categorie").ToString
            ' A null in any numeric column becomes 0, which the rest of the class treats as an
            ' unset condition.
            _NumLact = If(dRow.IsNull("NumLact"), CShort(0), CShort(dRow("NumLact")))
            _AgeMinimum = If(dRow.IsNull("AgeMinimum"), 0, CInt(dRow("AgeMinimum")))
            _AgeMaximum = If(dRow.IsNull("AgeMaximum"), 0, CInt(dRow("AgeMaximum")))
            _TbMinimum = If(dRow.IsNull("TbMinimum"), 0, CDec(dRow("TbMinimum")))
            _TaMinimum = If(dRow.IsNull("TaMinimum"), 0, CDec(dRow("TaMinimum")))
            _LaitMinimum = If(dRow.IsNull("LaitMinimum"), 0, CInt(dRow("LaitMinimum")))
            _AgePremVelageMinimum = If(dRow.IsNull("AgePremVelageMinimum"), 0, CInt(dRow("AgePremVelageMinimum")))
            _AgePremVelageMaximum = If(dRow.IsNull("AgePremVelageMaximum"), 0, CInt(dRow("AgePremVelageMaximum")))
            _LaitMeilleurControleMin = If(dRow.IsNull("LaitMeilleurControleMin"), 0, CDec(dRow("LaitMeilleurControleMin")))
        End Sub

        ''' <summary>
        ''' The checks form an ElseIf chain, so only the first failing rule shows its warning and
        ''' sets Validated to False; later rules are reached only once the earlier ones pass.
        ''' </summary>
        Protected Overrides Sub OnValidating(e As GallaTor.Objets.Core.ValidatingEventArgs)
            MyBase.OnValidating(e)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            ' A criterion must belong to an event, so a zero event id stops validation first.
            If _CdEvenement = 0 Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code de la manifestation est obligatoire !")
                e.Validated = False
            ElseIf _AgeMinimum <> 0 And _AgeMaximum <> 0 And _AgeMinimum > _AgeMaximum Then
                ' Rejects an inverted age range only when both bounds are set. For example, min 24
                ' with max 12 fails, while min 24 with max 0 passes because 0 means no maximum.
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "L'âge minimum ne peut être supérieur à l'âge maximum !")
                e.Validated = False
            ElseIf Race Is Nothing And Categorie Is Nothing And _NumLact = 0 And _AgeMinimum = 0 And _AgeMaximum = 0 And _TbMinimum = 0 _
                                    And _TaMinimum = 0 And _LaitMinimum = 0 And _AgePremVelageMinimum = 0 And _AgePremVelageMaximum = 0 _
                                    And _LaitMeilleurControleMin = 0 Then
                ' Reached when no condition at all is set. Race and Categorie are the lookup
                ' results, so unknown codes count as empty here, and a comment alone does not make
                ' a valid criterion.
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Au moins une condition doit être renseignée pour constituer un critère valide !")
                e.Validated = False
            ElseIf _AgePremVelageMinimum <> 0 And _AgePremVelageMaximum <> 0 And _AgePremVelageMinimum > _AgePremVelageMaximum Then
                ' Same ordering rule as the age range, applied to first-calving ages. It is only
                ' reported when the three earlier checks have passed.
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "L'âge minimum du premier vêlage ne peut être supérieur à l'âge maximum du premier vêlage !")
                e.Validated = False
            End If
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Business identity is the database id as an invariant numeric string; it is 0 until the
        ''' first insert.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return IdCritParticipation.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Critère de participation à une manifestation"
            End Get
        End Property

        ''' <summary>
        ''' Identifiant unique en base
        ''' </summary>
        ''' <returns> Integer </returns>
        Public ReadOnly Property IdCritParticipation As Integer
            Get
                ' The primary key is held by the base class and converted to Integer here.
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Commentaire sur le critère de sélection
        ''' </summary>
        ''' <returns> String </returns>
        Public Property Commentaire As String
            Get
                Return _Commentaire
            End Get
            Set(value As String)
                ' Object.Equals skips notifications when the value does not change. The changing
                ' and changed events wrap the assignment so listeners see both the old and the new
                ' state.
                If Not Object.Equals(_Commentaire, value) Then
                    OnPropertyChanging(NameOf(Commentaire))
                    _Commentaire = value
                    OnPropertyChanged(NameOf(Commentaire))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Code de la manifestation
        ''' </summary>
        ''' <returns> Integer </returns>
        Public Property CodeEvenement As Integer
            Get
                Return _CdEvenement
            End Get
            Set(value As Integer)
                ' The same no-op-on-equal pattern as Commentaire. A zero value here is what
                ' OnValidating rejects.
                If Not Object.Equals(_CdEvenement, value) Then
                    OnPropertyChanging(NameOf(CodeEvenement))
                    _CdEvenement = value
                    OnPropertyChanged(NameOf(CodeEvenement))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Code de la Race
        ''' </summary>
        ''' <returns> String </returns>
        Public Property CodeRace As String
            Get
                Return _CodeRace
            End Get
            Set(value As String)
                ' Any code that Race.RaceExists rejects is silently ignored and the previous code
                ' is kept; no exception is raised.
                If Race.RaceExists(value) Then
                    If Not Object.Equals(_CodeRace, value) Then
                        ' Race, RaceLibelle and RaceLibelleDetaille are all derived from the code,
                        ' so they are notified together with it.
                        OnPropertyChanging(NameOf(CodeRace), NameOf(Race),
                                           NameOf(RaceLibelle), NameOf(RaceLibelleDetaille))
                        _CodeRace = value
                        OnPropertyChanged(NameOf(CodeRace), NameOf(Race),
                                          NameOf(RaceLibelle), NameOf(RaceLibelleDetaille))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Race
        ''' </summary>
        ''' <returns> Race </returns>
        Public ReadOnly Property Race As Race
            Get
                ' Looks the race up on every read instead of caching it, so it always reflects the
                ' current code.
                Return Race.GetRace(_CodeRace)
            End Get
        End Property

        ''' <summary>
        ''' Libellé de la race
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property RaceLibelle As String
            Get
                ' Holds the lookup in a local so it runs once; an unknown code gives an empty
                ' label instead of an error.
                Dim r As Race = Race
                Return If(r Is Nothing, String.Empty, r.Libelle)
            End Get
        End Property

        ''' <summary>
        ''' Libellé détaillé de la race
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property RaceLibelleDetaille As String
            Get
                Dim r As Race = Race
                Return If(r Is Nothing, String.Empty, r.LibelleDetaille)
            End Get
        End Property

        ''' <summary>
        ''' Code de la Catégorie
        ''' </summary>
        ''' <returns> String </returns>
        Public Property CodeCategorie As String
            Get
                Return _CodeCategorie
            End Get
            Set(value As String)
                ' CategorieExists returns False for null or empty strings, so this setter can
                ' never clear the category. An unknown code is ignored without error. The
                ' dictionary behind it is loaded including the all-categories entry, so that code
                ' is accepted.
                If CategorieBovinPresente.CategorieExists(value) Then
                    If Not Object.Equals(_CodeCategorie, value) Then
                        ' Categorie and LibelleCategorie are derived from the code, so they are
                        ' notified with it.
                        OnPropertyChanging(NameOf(CodeCategorie), NameOf(Categorie), NameOf(LibelleCategorie))
                        _CodeCategorie = value
                        OnPropertyChanged(NameOf(CodeCategorie), NameOf(Categorie), NameOf(LibelleCategorie))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Catégorie
        ''' </summary>
        ''' <returns> CategorieBovinPresente </returns>
        Public ReadOnly Property Categorie As CategorieBovinPresente
            Get
                ' Returns Nothing for an empty or unknown code. The lookup dictionary is loaded on
                ' the first call and then reused.
                Return CategorieBovinPresente.GetCategorie(_CodeCategorie)
            End Get
        End Property

        ''' <summary>
        ''' Libellé de la catégorie
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property LibelleCategorie As String
            Get
                ' Empty label when the code is not in the dictionary.
                Dim c As CategorieBovinPresente = Categorie
                Return If(c Is Nothing, String.Empty, c.Libelle)
            End Get
        End Property

        ''' <summary>
        ''' Numéro de la lactation
        ''' </summary>
        ''' <returns> Short </returns>
        Public Property NumeroLactation As Short
            Get
                Return _NumLact
            End Get
            Set(value As Short)
                If Not Object.Equals(_NumLact, value) Then
                    ' The label is recomputed from _NumLact, so it is notified together with the
                    ' number.
                    OnPropertyChanging(NameOf(NumeroLactation), NameOf(LibelleNumeroLactation))
                    _NumLact = value
                    OnPropertyChanged(NameOf(NumeroLactation), NameOf(LibelleNumeroLactation))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Libellé du numéro de la lactation
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property LibelleNumeroLactation As String
            Get
                ' 0 gives an empty label and any other value its invariant text; for example, 2
                ' gives "2".
                Return If(_NumLact = 0, String.Empty, StringExtensions.ToFormatInvariant("{0}", _NumLact))
            End Get
        End Property

        ''' <summary>
        ''' Age minimum
        ''' </summary>
        ''' <returns> Integer </returns>
        Public Property AgeMinimum As Integer
            Get
                Return _AgeMinimum
            End Get
            Set(value As Integer)
                If Not Object.Equals(_AgeMinimum, value) Then
                    ' The label depends on this value and is notified with it.
                    OnPropertyChanging(NameOf(AgeMinimum), NameOf(LibelleAgeMinimum))
                    _AgeMinimum = value
                    OnPropertyChanged(NameOf(AgeMinimum), NameOf(LibelleAgeMinimum))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Libellé de l'âge minimum
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property LibelleAgeMinimum As String
            Get
                ' 0 is shown as empty because it means there is no lower bound.
                Return If(_AgeMinimum = 0, String.Empty, _AgeMinimum.ToNumberInvariantString)
            End Get
        End Property

        ''' <summary>
        ''' Age maximum
        ''' </summary>
        ''' <returns> Integer </returns>
        Public Property AgeMaximum As Integer
            Get
                Return _AgeMaximum
            End Get
            Set(value As Integer)
                If Not Object.Equals(_AgeMaximum, value) Then
                    ' Keeps LibelleAgeMaximum in step with the value.
                    OnPropertyChanging(NameOf(AgeMaximum), NameOf(LibelleAgeMaximum))
                    _AgeMaximum = value
                    OnPropertyChanged(NameOf(AgeMaximum), NameOf(LibelleAgeMaximum))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Libellé de l'âge maximum
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property LibelleAgeMaximum As String
            Get
                ' 0 is shown as empty because it means there is no upper bound.
                Return If(_AgeMaximum = 0, String.Empty, _AgeMaximum.ToNumberInvariantString)
            End Get
        End Property

        ''' <summary>
        ''' TB minimum
        ''' </summary>
        ''' <returns> Decimal </returns>
        Public Property TBMinimum As Decimal
            Get
                Return _TbMinimum
            End Get
            Set(value As Decimal)
                If Not Object.Equals(_TbMinimum, value) Then
                    ' Notifies the dependent label along with TBMinimum.
                    OnPropertyChanging(NameOf(TBMinimum), NameOf(LibelleTBMinimum))
                    _TbMinimum = value
                    OnPropertyChanged(NameOf(TBMinimum), NameOf(LibelleTBMinimum))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Libellé du TB minimum
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property LibelleTBMinimum As String
            Get
                ' 0 shows as empty. Unlike LibelleLaitMeilleurControleMinimum, this label uses
                ' ToNumberString rather than the invariant variant.
                Return If(_TbMinimum = 0, String.Empty, _TbMinimum.ToNumberString(1))
            End Get
        End Property

        ''' <summary>
        ''' TA minimum
        ''' </summary>
        ''' <returns> Decimal </returns>
        Public Property TAMinimum As Decimal
            Get
                Return _TaMinimum
            End Get
            Set(value As Decimal)
                If Not Object.Equals(_TaMinimum, value) Then
                    ' Notifies the dependent label along with TAMinimum.
                    OnPropertyChanging(NameOf(TAMinimum), NameOf(LibelleTAMinimum))
                    _TaMinimum = value
                    OnPropertyChanged(NameOf(TAMinimum), NameOf(LibelleTAMinimum))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Libellé du TA minimum
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property LibelleTAMinimum As String
            Get
                ' 0 shows as empty; the formatting is the same ToNumberString call as the TB
                ' label.
                Return If(_TaMinimum = 0, String.Empty, _TaMinimum.ToNumberString(1))
            End Get
        End Property

        ''' <summary>
        ''' Lait minimum
        ''' </summary>
        ''' <returns> Integer </returns>
        Public Property LaitMinimum As Integer
            Get
                Return _LaitMinimum
            End Get
            Set(value As Integer)
                If Not Object.Equals(_LaitMinimum, value) Then
                    ' Notifies the dependent label along with LaitMinimum.
                    OnPropertyChanging(NameOf(LaitMinimum), NameOf(LibelleLaitMinimum))
                    _LaitMinimum = value
                    OnPropertyChanged(NameOf(LaitMinimum), NameOf(LibelleLaitMinimum))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Libellé du lait minimum
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property LibelleLaitMinimum As String
            Get
                ' 0 shows as empty because it means there is no milk threshold.
                Return If(_LaitMinimum = 0, String.Empty, _LaitMinimum.ToNumberInvariantString)
            End Get
        End Property

        ''' <summary>
        ''' Age minimum du premier vêlage
        ''' </summary>
        ''' <returns> Integer </returns>
        Public Property AgePremierVelageMinimum As Integer
            Get
                Return _AgePremVelageMinimum
            End Get
            Set(value As Integer)
                If Not Object.Equals(_AgePremVelageMinimum, value) Then
                    ' Notifies the dependent label along with the minimum first-calving age.
                    OnPropertyChanging(NameOf(AgePremierVelageMinimum), NameOf(LibelleAgePremierVelageMinimum))
                    _AgePremVelageMinimum = value
                    OnPropertyChanged(NameOf(AgePremierVelageMinimum), NameOf(LibelleAgePremierVelageMinimum))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Libellé de l'âge minimum du premier vêlage
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property LibelleAgePremierVelageMinimum As String
            Get
                ' 0 shows as empty because it means there is no lower bound.
                Return If(_AgePremVelageMinimum = 0, String.Empty, _AgePremVelageMinimum.ToNumberInvariantString)
            End Get
        End Property

        ''' <summary>
        ''' Age Maximum du premier vêlage
        ''' </summary>
        ''' <returns> Integer </returns>
        Public Property AgePremierVelageMaximum As Integer
            Get
                Return _AgePremVelageMaximum
            End Get
            Set(value As Integer)
                If Not Object.Equals(_AgePremVelageMaximum, value) Then
                    ' Notifies the dependent label along with the maximum first-calving age.
                    OnPropertyChanging(NameOf(AgePremierVelageMaximum), NameOf(LibelleAgePremierVelageMaximum))
                    _AgePremVelageMaximum = value
                    OnPropertyChanged(NameOf(AgePremierVelageMaximum), NameOf(LibelleAgePremierVelageMaximum))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Libellé de l'âge maximum du premier vêlage
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property LibelleAgePremierVelageMaximum As String
            Get
                ' 0 shows as empty because it means there is no upper bound.
                Return If(_AgePremVelageMaximum = 0, String.Empty, _AgePremVelageMaximum.ToNumberInvariantString)
            End Get
        End Property

        ''' <summary>
        ''' Lait minimal du meilleur contrôle
        ''' </summary>
        ''' <returns> Decimal </returns>
        Public Property LaitMeilleurControleMinimum As Decimal
            Get
                Return _LaitMeilleurControleMin
            End Get
            Set(value As Decimal)
                If Not Object.Equals(_LaitMeilleurControleMin, value) Then
                    ' Notifies the dependent label along with the value.
                    OnPropertyChanging(NameOf(LaitMeilleurControleMinimum), NameOf(LibelleLaitMeilleurControleMinimum))
                    _LaitMeilleurControleMin = value
                    OnPropertyChanged(NameOf(LaitMeilleurControleMinimum), NameOf(LibelleLaitMeilleurControleMinimum))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Libellé du lait minimal du meilleur contrôle
        ''' </summary>
        ''' <returns> String </returns>
        Public ReadOnly Property LibelleLaitMeilleurControleMinimum As String
            Get
                ' 0 shows as empty; any other value goes through the invariant formatter with
                ' argument 1.
                Return If(_LaitMeilleurControleMin = 0, String.Empty, _LaitMeilleurControleMin.ToNumberInvariantString(1))
            End Get
        End Property

#End Region

#Region " Méthodes partagées "

        ''' <summary>
        ''' Uses a new data worker for each call and returns the single row for the id, or whatever
        ''' GetDataRow yields when none matches.
        ''' </summary>
        Private Shared Function ReadData(idCritPart As Integer) As DataRow
            Return Data.EdeDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure,
                                                             "ede.sp_get_MANELV_CRIT_PARTICIPATION_Id",
                                                             New SqlParameter("@IdCritPart", idCritPart))

        End Function

        ''' <summary>
        ''' Returns Nothing instead of throwing when no row comes back, so callers must test the
        ''' result.
        ''' </summary>
        Public Shared Function Load(idCritPart As Integer) As CritereParticipation
            Dim dRow As DataRow = ReadData(idCritPart)
            Return If(dRow Is Nothing, Nothing, New CritereParticipation(dRow, 1))
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Collection dédiée de CritereParticipation
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class CritereParticipationCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of CritereParticipation)


#Region " Constructeurs "

        ''' <summary>
        ''' Private so that instances come from NewInstance or Load.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur protégé pour la désérialisation
        ''' </summary>
        ''' <param name="info"> Information de sérialisation </param>
        ''' <param name="context"> Contexte de sérialisation </param>
        Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            ' Deserialization constructor; the base collection restores the items.
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Sérialisation "

        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            ' Adds nothing to the base implementation.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthodes partagées "

#Region " Création d'une nouvelle instance "

        ''' <summary>
        ''' Retourne une nouvelle instance de CritereParticipationCollection
        ''' </summary>
        ''' <returns> CritereParticipationCollection </returns>
        Public Shared Function NewInstance() As CritereParticipationCollection
            ' Returns an empty collection, ready to be filled.
            Return New CritereParticipationCollection()
        End Function

        ''' <summary>
        ''' Retourne une nouvelle instance de CritereParticipationCollection à partir du résultat d'une requête
        ''' </summary>
        ''' <param name="queryResult"> Résultat d'une requête </param>
        ''' <returns> CritereParticipationCollection </returns>
        Public Shared Function NewInstance(queryResult As Generic.IEnumerable(Of CritereParticipation)) As CritereParticipationCollection
            Dim col As CritereParticipationCollection = NewInstance()
            ' The base class fills the collection from the supplied sequence.
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

#Region " Chargement d'une nouvelle instance "

        ''' <summary>
        ''' Both Load overloads delegate to InternalLoad; this one passes no progress handler.
        ''' </summary>
        Public Shared Function Load(evt As Evenement) As CritereParticipationCollection
            Return InternalLoad(evt, Nothing)
        End Function

        Public Shared Function Load(evt As Evenement, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CritereParticipationCollection
            ' Passes the caller's handler so it receives data-processing events during the query.
            Return InternalLoad(evt, handler)
        End Function

        ''' <summary>
        ''' Loads every criterion of one event. A null event throws, and a null table returns
        ''' Nothing instead of an empty collection.
        ''' </summary>
        Private Shared Function InternalLoad(evt As Evenement, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CritereParticipationCollection

            ' Paramètres obligatoires
            If evt Is Nothing Then Throw New ArgumentNullException(NameOf(evt))

            ' Worker
            Dim worker As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance

            ' Nouvelle instance
            Dim col As CritereParticipationCollection = NewInstance()
            ' Events are connected before the query so the handler sees its progress, and they are
            ' disconnected just before returning.
            ConnectDataProcessingEvents(col, worker, handler)

            ' The event is identified by IdEvenement, which is passed as @CdEvenement, the same
            ' key each criterion stores.
            Dim dt As DataTable = worker.
                        GetDataTable(handler,
                                     CommandType.StoredProcedure,
                                     "ede.sp_getcol_MANELV_CRIT_PARTICIPATION_Event",
                                     New SqlParameter("@CdEvenement", evt.IdEvenement))
            ' A null table means the query gave no result, and the caller gets Nothing instead of
            ' an empty collection.
            If dt Is Nothing Then
                col = Nothing
            Else
                ' The rows are turned into entities by the base collection's Fill.
                col.Fill(True, dt)
            End If

            ' On retourne la collection
            DisconnectDataProcessingEvents(col, worker, handler)
            ' Returns either the filled collection or Nothing.
            Return col

        End Function

#End Region

#End Region

    End Class

End Namespace
