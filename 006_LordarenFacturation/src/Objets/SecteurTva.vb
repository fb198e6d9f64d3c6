Imports GallaTor.Data
Imports GallaTor.Extensions
Imports Microsoft.Data.SqlClient

Namespace Objets

#Region "Classe SecteurTva"

    ''' <summary>Classe métier représentant un secteur TVA (créé dans le master).</summary>
    <Serializable()>
    Public NotInheritable Class SecteurTva
        Inherits GallaTor.Objets.Core.SqlServer.SqlServerUpdatableDataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of SecteurTva)
        Implements IComparable(Of SecteurTva)


#Region "Champs privés"

        Private _CdComptabilite As String
        Private _CodeTva As String
        Private _TauxTVA As Decimal
        Private _Libelle As String
        Private _DtDebValidite As Date
        Private _DtFinValidite As Date
        Private _TypeSecteurTVA As String

#End Region

#Region "Création de l'instance"

        ''' <summary>Créer une nouvelle instance de la classe <see cref="T:Lordaren.Facturation.Objets.SecteurTva"></see>.</summary>
        Public Sub New()
            ' The dates start as Date.MinValue. Validation and IsValidForDate read that value as
            ' "not set".
            MyBase.New
            _CdComptabilite = String.Empty
            _CodeTva = String.Empty
            _TauxTVA = 0
            _Libelle = String.Empty
            _Libelle = String.Empty
            _DtDebValidite = Nothing
            _DtFinValidite = Nothing
            _TypeSecteurTVA = String.Empty
        End Sub

        ''' <summary>Initialiser une instance de classe à partir d'une ligne de données.</summary>
        ''' <param name="dRow">Ligne decontenant les données.</param>
        ''' <param name="rowPosition">Position de la ligne dans la source de données.</param>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#End Region

#Region "Éléments privés"

        ''' <summary>Retourner les données de l'enregistrement depuis la source de données.</summary>
        ''' <param name="idSecteurTva">Identifiant du secteur TVA.</param>
        ''' <returns>Retourne la ligne contenant les données.</returns>
        Private Shared Function ReadData(ByVal idSecteurTva As Integer) As DataRow

            ' When the procedure returns no row, ReadData returns Nothing, and Load then returns
            ' Nothing.
            Return InterServices.Data.InterServicesDataWorker.NewInstance.
                                        GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_SECTEUR_TVA",
                                         New SqlParameter("@IdSecteurTva", idSecteurTva))
        End Function

        ''' <summary>Charger les données de l'enregistrement depuis la source de données.</summary>
        ''' <param name="idSecteurTva">Identifiant du secteur TVA.</param>
        ''' <returns>Retourne l'instance ainsi chargée.</returns>
        Private Shared Function Load(ByVal idSecteurTva As Integer) As SecteurTva

            Dim dr As DataRow = ReadData(idSecteurTva)
            If dr IsNot Nothing Then Return New SecteurTva(dr, 1)
            Return Nothing

        End Function

        ''' <summary>Indique si le secteur TVA a été utilisé dans des tarifs.</summary>
        ''' <param name="tv">Secteur TVA à tester.</param>
        ''' <returns>Retourne <c>True</c> s'il est utilisé, <c>False</c> sinon.</returns>
        Public Shared Function IsUsed(ByVal tv As SecteurTva) As Boolean
            If tv Is Nothing Then Throw New ArgumentNullException("tv")

            ' The sector counts as used as soon as the procedure returns a count greater than
            ' zero.
            Dim nb As Integer = CType(InterServices.Data.InterServicesDataWorker.NewInstance.
                        ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getused_FAC_SECTEUR_TVA",
                                       New SqlParameter("@CdSecteurTva", tv.IdSecteurTva)), Integer)

            Return (nb > 0)

        End Function

        ''' <summary>Indique si la période de validité du secteur TVA est incompatible avec d'autres périodes de validité (du même secteur TVA).</summary>
        ''' <param name="tv">Secteur TVA à tester.</param>
        ''' <returns>Retourne <c>True</c> si chevauchement, <c>False</c> sinon.</returns>
        Public Shared Function EstChevauchement(ByVal tv As SecteurTva) As Boolean
            If tv Is Nothing Then Throw New ArgumentNullException("tv")

            ' The record's own id is sent together with its period, accounting code and VAT code.
            ' The VarChar sizes are 3 and 4 characters.
            Dim spmId As New SqlParameter("@IdSecteurTva", SqlDbType.Int)
            Dim spmDtDebValidite As New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
            Dim spmDtFinValidite As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)
            Dim spmCdComptable As New SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3)
            Dim spmCodeTVa As New SqlParameter("@CodeTva", SqlDbType.VarChar, 4)

            Dim worker As InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance
            spmId.Value = worker.FillParameter(tv.IdSecteurTva)
            spmDtDebValidite.Value = worker.FillParameter(tv.DateDebutValidite)
            spmDtFinValidite.Value = worker.FillParameter(tv.DateFinValidite)
            spmCdComptable.Value = worker.FillParameter(tv.CodeComptabilite)
            spmCodeTVa.Value = worker.FillParameter(tv.CodeTva)

            Dim nb As Integer = CType(worker.ExecuteScalar(CommandType.StoredProcedure,
                                                           "dbo.sp_getchevauchement_FAC_SECTEUR_TVA",
                                                           spmId, spmDtDebValidite, spmDtFinValidite, spmCdComptable, spmCodeTVa), Integer)

            Return (nb > 0)

        End Function

        ''' <summary>Indique si la période de validité du secteur TVA est incompatible avec d'autres objets métier (Tarifs).</summary>
        ''' <param name="tv">Secteur TVA à tester.</param>
        ''' <returns>Retourne <c>True</c> si chevauchement, <c>False</c> sinon.</returns>
        Public Shared Function EstIncoherent(ByVal tv As SecteurTva) As Boolean
            If tv Is Nothing Then Throw New ArgumentNullException("tv")

            ' The id is sent under the parameter name @CdSecteurTva, the same name IsUsed uses.
            Dim spmId As New SqlParameter("@CdSecteurTva", SqlDbType.Int)
            Dim spmDtDebValidite As New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
            Dim spmDtFinValidite As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)

            Dim worker As InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance
            spmId.Value = worker.FillParameter(tv.IdSecteurTva)
            spmDtDebValidite.Value = worker.FillParameter(tv.DateDebutValidite)
            spmDtFinValidite.Value = worker.FillParameter(tv.DateFinValidite)
            Dim nb As Integer = CType(worker.ExecuteScalar(CommandType.StoredProcedure,
                                                           "dbo.sp_getIncoherent_FAC_SECTEUR_TVA",
                                                           spmId, spmDtDebValidite, spmDtFinValidite), Integer)

            Return (nb > 0)

        End Function

#End Region

#Region "Sérialisation"

        ''' <summary>Constructeur privé pour la désérialisation.</summary>
        ''' <param name="info">Informations de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation.</param>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
                        ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.New(info, context)

        End Sub

        ''' <summary>Remplissage d'un <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> avec les données nécessaires pour désérialiser cet objet.</summary>
        ''' <param name="info">Informations de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation.</param>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo,
                                           ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

        ''' <summary>Sérialisation personnalisée.</summary>
        ''' <param name="writer">Objet de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation.</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter,
                                                           ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_CdComptabilite)
            writer.WriteOptimized(_CodeTva)
            ' The writes must stay in exactly the same order and use the same types as the reads
            ' in InternalDeserializeOwnedData. The base data always comes first.
            writer.WriteOptimized(_TauxTVA)
            writer.WriteOptimized(_Libelle)
            writer.WriteOptimized(_DtDebValidite)
            writer.WriteOptimized(_DtFinValidite)
            writer.WriteOptimized(_TypeSecteurTVA)

        End Sub

        ''' <summary>Désérialisation personnalisée.</summary>
        ''' <param name="reader">Objet de désérialisation.</param>
        ''' <param name="context">Contexte de désérialisation.</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader,
                                                             ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' These reads must match the write order in InternalSerializeOwnedData field for
                ' field. A new field has to be added at the same position in both methods.
                _CdComptabilite = .ReadOptimizedString
                _CodeTva = .ReadOptimizedString
                _TauxTVA = .ReadOptimizedDecimal
                _Libelle = .ReadOptimizedString
                _DtDebValidite = .ReadOptimizedDateTime
                _DtFinValidite = .ReadOptimizedDateTime
                _TypeSecteurTVA = .ReadOptimizedString
            End With

        End Sub

#End Region

#Region "Membres de Interfaces"

        ''' <summary>Créer une copie de l'objet sous forme d'une nouvelle instance.</summary>
        ''' <returns>Retourne la copie.</returns>
        Public Shadows Function Copy() As SecteurTva Implements GallaTor.Objets.Core.ICopyable(Of SecteurTva).Copy
            Return CType(MyBase.CopyCore(), SecteurTva)
        End Function

        ''' <summary>Comparer deux <see cref="T:Lordaren.Facturation.Objets.SecteurTva"></see>.</summary>
        ''' <param name="other">Instance devant être comparée avec l'instance courante.</param>
        ''' <returns>If other is not a valid instance, this method throws an exception.</returns>
        ''' <exception cref="ArgumentNullException"/>
        Public Function CompareTo(ByVal other As SecteurTva) As Integer Implements IComparable(Of SecteurTva).CompareTo
            ' The order follows the id. Nothing throws here, whereas Equals returns False for
            ' Nothing.
            If other Is Nothing Then Throw New ArgumentNullException("other")

            Return Me.IdSecteurTva.CompareTo(other.IdSecteurTva)

        End Function

        ''' <summary>Indique si cette instance et un autre objet sont égaux.</summary>
        ''' <param name="obj">Objet devant être comparé avec l'instance.</param>
        ''' <returns>Retourne <c>True</c> si <paramref name="obj"></paramref> est un secteur TVA ayant le même identifiant que l'instance courante, <c>False</c> sinon.</returns>
        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean

            ' Equality is decided by the id alone, as in GetHashCode. Two instances with the same
            ' id are equal even if their other fields differ.
            Dim other As SecteurTva = TryCast(obj, SecteurTva)

            If other Is Nothing Then
                Return False
            Else
                Return (Me.IdSecteurTva = other.IdSecteurTva)
            End If

        End Function

        ''' <summary>Retourner le code de hachage pour cette instance.</summary>
        ''' <returns>Retourner le code de hachage pour cette instance.</returns>
        Public Overrides Function GetHashCode() As Integer
            ' The hash uses only the id, to stay consistent with Equals.
            Return Me.IdSecteurTva.GetHashCode()
        End Function

#End Region

#Region "Éléments hérités"

        ''' <summary>Obtenir la ligne de données depuis la source.</summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return ReadData(Me.IdSecteurTva)
            End Get
        End Property

        ''' <summary>Connecteur de données associé à l'objet métier.</summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                Return InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property

        ''' <summary>Remplir les propriétés de l'instance à partir d'une ligne de données.</summary>
        ''' <param name="dRow">Ligne contenant les données.</param>
        ''' <param name="rowPosition">Position de la ligne dans la source de données.</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)

            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' The primary key is set first, so IdSecteurTva is available while the other fields
            ' are filled.
            Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdSecteurTva")))

            ' Only the accounting code is trimmed. The other text columns are kept as read.
            _CdComptabilite = dRow("CdComptabilite").ToString.Trim
            _CodeTva = dRow("CodeTva").ToString
            _TauxTVA = CDec(dRow("TauxTVA"))
            _Libelle = dRow("Libelle").ToString
            _DtDebValidite = CDate(dRow("DtDebValidite"))
            ' A null end date becomes Date.MinValue, which means no end of validity.
            _DtFinValidite = If(Not dRow.IsNull("DtFinValidite"), CDate(dRow("DtFinValidite")), Nothing)
            ' A null type becomes an empty string, never Nothing.
            _TypeSecteurTVA = If(Not dRow.IsNull("TypeSecteurTVA"), dRow("TypeSecteurTVA").ToString, String.Empty)

        End Sub

        ''' <summary>Valider l'instance.</summary>
        ''' <param name="e">Argument associé à l'événement de validation.</param>
        ''' <exception cref="ArgumentNullException">Si <paramref name="e"></paramref> vaut <c>Nothing</c> (<c>Null</c> en C#).</exception>
        Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)

            ' The base validation runs first. After that, checks stop at the first failure, and
            ' each failure shows a warning and clears Validated. The local field checks come
            ' before the two database checks, so incomplete input never reaches the database.
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)

            If String.IsNullOrEmpty(Me.CodeComptabilite) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code comptabilite pour ce secteur TVA est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            If String.IsNullOrEmpty(_Libelle) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le libellé de ce secteur TVA est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            ' An unset date equals Date.MinValue, which is the value Nothing gives a Date.
            If _DtDebValidite = Nothing Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date de début de validité de ce secteur TVA est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            ' An unset end date means the period is open-ended, and then this check is skipped.
            ' Otherwise the end must be strictly later than the start, so equal dates are
            ' rejected.
            If _DtFinValidite <> Nothing AndAlso _DtFinValidite <= _DtDebValidite Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La date de fin de validité de ce secteur TVA ne peut être inférieure ou égale à la date de début de validité !")
                e.Validated = False
                Exit Sub
            End If

            If Me.Comptabilite IsNot Nothing Then
                ' The accounting options are read as they apply on the start-of-validity date.
                Dim optionsComptabilite As InterServices.Objets.OptionsComptabilite = Me.Comptabilite.GetOptions(_DtDebValidite)
                If optionsComptabilite.EstComptabiliteMuse Or optionsComptabilite.EstComptabiliteQualiac Then
                    If String.IsNullOrEmpty(_TypeSecteurTVA) Then
                        GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Pour une comptabilité MUSE/QUALIAC, le type de secteur TVA est obligatoire !")
                        e.Validated = False
                        Exit Sub
                    End If
                End If
            End If

            ' Overlap with the other periods is checked before coherence with tariffs. Both checks
            ' query the database on every validation.
            If EstChevauchement(Me) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La période de validité de ce secteur TVA est incompatible avec les autres périodes de ce type de secteur TVA !")
                e.Validated = False
                Exit Sub
            End If

            If EstIncoherent(Me) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La période de validité de ce secteur TVA est incompatible avec des tarifs utilisant ce type de secteur TVA !")
                e.Validated = False
                Exit Sub
            End If

        End Sub

        ''' <summary>Supprimer l'enregistrement associé à cette instance.</summary>
        ''' <returns>Retourne <c>True</c> si l'enregistrement a été supprimé, <c>False</c> s'il ne l'a pas été (ou s'il n'existe pas).</returns>
        Public Overrides Function Delete() As Boolean

            ' EstUtilise queries the database on each call. A sector used in tariffs is never
            ' deleted here. In the message, {0} is the id and {1} is the full label.
            If EstUtilise Then
                GallaTor.UI.Core.UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, "Le secteur TVA '{1} ({0})' ne peut être supprimé car il est utilisé dans des tarifs !", Me.IdSecteurTva, Me.LibelleComplet)
                Return False
            End If

            Dim idTva As Integer = Me.IdSecteurTva
            Dim deleted As Boolean = MyBase.Delete()
            If deleted Then ResetDictionary(idTva)
            Return deleted

        End Function

#End Region

        ''' <summary>Obtenir une chaîne rempresentant de façon unique l'identité métier d'une instance.</summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The id is formatted with the invariant culture, so the identity string does not
                ' depend on the current culture.
                Return Me.IdSecteurTva.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Secteur TVA"
            End Get
        End Property


#Region "Propriétés"

        ''' <summary>Identifiant du secteur TVA</summary>
        Public ReadOnly Property IdSecteurTva() As Integer
            Get
                Return CInt(Me.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>Comptabilité.</summary>
        Public Property Comptabilite() As InterServices.Objets.Comptabilite
            Get
                ' The comptabilité is resolved from the stored code on each read.
                Return InterServices.Objets.Comptabilite.GetComptabilite(_CdComptabilite)
            End Get
            Set(ByVal value As InterServices.Objets.Comptabilite)
                ' Clearing the comptabilité stores an empty code, not Nothing. Both property names
                ' are notified because CodeComptabilite reads the same field.
                Dim idComptabilite As String = If(value Is Nothing, String.Empty, value.IdComptabilite)
                If Not (Object.Equals(_CdComptabilite, idComptabilite)) Then
                    MyBase.OnPropertyChanging("Comptabilite", "CodeComptabilite")
                    _CdComptabilite = idComptabilite
                    MyBase.OnPropertyChanged("Comptabilite", "CodeComptabilite")
                End If
            End Set
        End Property

        ''' <summary>Code de la comptabilité.</summary>
        Public ReadOnly Property CodeComptabilite() As String
            Get
                Return _CdComptabilite
            End Get
        End Property

        ''' <summary>Code TVA</summary>
        Public Property CodeTva() As String
            Get
                Return _CodeTva
            End Get
            Set(ByVal value As String)
                If Not (Object.Equals(_CodeTva, value)) Then
                    ' LibelleComplet is built from CodeTva, so it is notified as well.
                    MyBase.OnPropertyChanging("CodeTva", "LibelleComplet")
                    _CodeTva = value
                    MyBase.OnPropertyChanged("CodeTva", "LibelleComplet")
                End If
            End Set
        End Property

        ''' <summary>Taux de TVA</summary>
        Public Property TauxTva() As Decimal
            Get
                Return _TauxTVA
            End Get
            Set(ByVal value As Decimal)
                ' Decimal equality compares values, so changing only the scale (1.0 to 1.00)
                ' raises no change event.
                If Not (Object.Equals(_TauxTVA, value)) Then
                    MyBase.OnPropertyChanging("TauxTva")
                    _TauxTVA = value
                    MyBase.OnPropertyChanged("TauxTva")
                End If
            End Set
        End Property

        ''' <summary>Libellé.</summary>
        Public Property Libelle() As String
            Get
                Return _Libelle
            End Get
            Set(ByVal value As String)
                If Not (Object.Equals(_Libelle, value)) Then
                    ' LibelleComplet is built from Libelle, so it is notified as well.
                    MyBase.OnPropertyChanging("Libelle", "LibelleComplet")
                    _Libelle = value
                    MyBase.OnPropertyChanged("Libelle", "LibelleComplet")
                End If
            End Set
        End Property

        ''' <summary>Libellé complet (code tva + libellé)</summary>
        Public ReadOnly Property LibelleComplet() As String
            Get
                ' Example: code "T1" and label "Normal" give "T1 - Normal". With only one of the
                ' two, that one is returned alone. With neither, the result is an empty string.
                If String.IsNullOrEmpty(_CodeTva) And String.IsNullOrEmpty(_Libelle) Then
                    Return String.Empty
                ElseIf String.IsNullOrEmpty(_CodeTva) Then
                    Return _Libelle
                ElseIf String.IsNullOrEmpty(_Libelle) Then
                    Return _CodeTva
                Else
                    Return "{0} - {1}".ToFormatInvariant(_CodeTva, _Libelle)
                End If
            End Get
        End Property

        ''' <summary>Date de début de validité</summary>
        Public Property DateDebutValidite() As Date
            Get
                Return _DtDebValidite
            End Get
            Set(ByVal value As Date)
                If Not (Object.Equals(_DtDebValidite, value)) Then
                    MyBase.OnPropertyChanging("DateDebutValidite")
                    _DtDebValidite = value
                    MyBase.OnPropertyChanged("DateDebutValidite")
                End If
            End Set
        End Property

        ''' <summary>Date de fin de validité</summary>
        Public Property DateFinValidite() As Date
            Get
                Return _DtFinValidite
            End Get
            Set(ByVal value As Date)
                If Not (Object.Equals(_DtFinValidite, value)) Then
                    MyBase.OnPropertyChanging("DateFinValidite")
                    _DtFinValidite = value
                    MyBase.OnPropertyChanged("DateFinValidite")
                End If
            End Set
        End Property

        ''' <summary>Type de secteur TVA</summary>
        Public Property TypeSecteurTva() As String
            Get
                Return _TypeSecteurTVA
            End Get
            Set(ByVal value As String)
                If Not (Object.Equals(_TypeSecteurTVA, value)) Then
                    MyBase.OnPropertyChanging("TypeSecteurTva")
                    _TypeSecteurTVA = value
                    MyBase.OnPropertyChanged("TypeSecteurTva")
                End If
            End Set
        End Property

        ''' <summary>Indique si le secteur TVA a été utilisé dans un tarif.</summary>
        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' Each read runs a database query.
                Return IsUsed(Me)
            End Get
        End Property

#End Region

#Region "Méthodes d'instance"

        ''' <summary>Indique si le secteur TVA est valide à la date indiquée.</summary>
        ''' <param name="dt">Date à tester. Seule la partie en jours sera prise en compte.</param>
        ''' <returns>Retourne <c>True</c> si valide, <c>False</c> sinon.</returns>
        Public Function IsValidForDate(ByVal dt As Date) As Boolean

            ' Only the date parts are compared, and both bounds are included. Example: with a
            ' start on day D and an end on D+10, days D and D+10 are valid and D+11 is not. An
            ' unset end date leaves the period open.
            If dt.Date < Me.DateDebutValidite.Date Then
                Return False
            ElseIf Me.DateFinValidite <> System.DateTime.MinValue Then
                If Me.DateFinValidite.Date < dt.Date Then
                    Return False
                End If
            End If

            Return True

        End Function

#End Region

#Region "Opérateurs"

        ''' <summary>Comparer 2 secteurs TVA (<c>==</c> en C#, <c>=</c> en Visual Basic).</summary>
        ''' <param name="sect1">1er secteur TVA à comparer</param>
        ''' <param name="sect2">2ème secteur TVA à comparer</param>
        ''' <returns>Retourne <c>True</c> si <paramref name="sect1"></paramref> est égal à <paramref name="sect2"></paramref>, <c>False</c> sinon.</returns>
        Public Shared Operator =(ByVal sect1 As SecteurTva, ByVal sect2 As SecteurTva) As Boolean
            ' A Nothing operand makes = return False, even when both operands are Nothing.
            If sect1 Is Nothing Or sect2 Is Nothing Then
                Return False
            Else
                Return sect1.Equals(sect2)
            End If
        End Operator

        ''' <summary>Comparer 2 secteurs TVA (<c>!=</c> en C#, <c>&lt;&gt;</c> en Visual Basic).</summary>
        ''' <param name="sect1">1er secteur TVA à comparer</param>
        ''' <param name="sect2">2ème secteur TVA à comparer</param>
        ''' <returns>Retourne <c>True</c> si <paramref name="sect1"></paramref> est différent de <paramref name="sect2"></paramref>, <c>False</c> sinon.</returns>
        Public Shared Operator <>(ByVal sect1 As SecteurTva, ByVal sect2 As SecteurTva) As Boolean
            ' A Nothing operand makes <> return True, even when both operands are Nothing.
            If sect1 Is Nothing Or sect2 Is Nothing Then
                Return True
            Else
                Return Not sect1.Equals(sect2)
            End If
        End Operator

        ''' <summary>Comparer 2 secteurs TVA (<c>&lt;=</c> en C#/Visual Basic).</summary>
        ''' <param name="sect1">1er secteur TVA à comparer</param>
        ''' <param name="sect2">2ème secteur TVA à comparer</param>
        ''' <returns>Retourne <c>True</c> si <paramref name="sect1"></paramref> est plus petit ou égal à <paramref name="sect2"></paramref>, <c>False</c> sinon.</returns>
        Public Shared Operator <=(ByVal sect1 As SecteurTva, ByVal sect2 As SecteurTva) As Boolean
            ' The ordering operators throw on Nothing, unlike = and <>.
            If sect1 Is Nothing Then Throw New ArgumentNullException("sect1")
            If sect2 Is Nothing Then Throw New ArgumentNullException("sect2")
            Return sect1.CompareTo(sect2) <= 0
        End Operator

        ''' <summary>Comparer 2 secteurs TVA (<c>&lt;</c> en C#/Visual Basic).</summary>
        ''' <param name="sect1">1er secteur TVA à comparer</param>
        ''' <param name="sect2">2ème secteur TVA à comparer</param>
        ''' <returns>Retourne <c>True</c> si <paramref name="sect1"></paramref> est plus petit à <paramref name="sect2"></paramref>, <c>False</c> sinon.</returns>
        Public Shared Operator <(ByVal sect1 As SecteurTva, ByVal sect2 As SecteurTva) As Boolean
            If sect1 Is Nothing Then Throw New ArgumentNullException("sect1")
            If sect2 Is Nothing Then Throw New ArgumentNullException("sect2")
            Return sect1.CompareTo(sect2) < 0
        End Operator

        ''' <summary>Comparer 2 secteurs TVA avec l'opérateur <c>&gt;</c> (Visual Basic/C#).</summary>
        ''' <param name="sect1">1er secteur TVA à comparer</param>
        ''' <param name="sect2">2ème secteur TVA à comparer</param>
        ''' <returns>Retourne <c>True</c> si <paramref name="sect1"></paramref> est plus grand à <paramref name="sect2"></paramref>, <c>False</c> sinon.</returns>
        Public Shared Operator >(ByVal sect1 As SecteurTva, ByVal sect2 As SecteurTva) As Boolean
            If sect1 Is Nothing Then Throw New ArgumentNullException("sect1")
            If sect2 Is Nothing Then Throw New ArgumentNullException("sect2")
            Return sect1.CompareTo(sect2) > 0
        End Operator

        ''' <summary>Comparer 2 secteurs TVA avec l'opérateur <c>&gt;=</c> (Visual Basic/C#).</summary>
        ''' <param name="sect1">1er secteur TVA à comparer</param>
        ''' <param name="sect2">2ème secteur TVA à comparer</param>
        ''' <returns>Retourne <c>True</c> si <paramref name="sect1"></paramref> est plus grand ou égal à <paramref name="sect2"></paramref>, <c>False</c> sinon.</returns>
        Public Shared Operator >=(ByVal sect1 As SecteurTva, ByVal sect2 As SecteurTva) As Boolean
            If sect1 Is Nothing Then Throw New ArgumentNullException("sect1")
            If sect2 Is Nothing Then Throw New ArgumentNullException("sect2")
            Return sect1.CompareTo(sect2) >= 0
        End Operator

#End Region

#Region "Dictionnaire et chargement"

        <Serializable()>
        Private NotInheritable Class SecteurTvaDictionary
            Inherits Dictionary(Of Integer, SecteurTva)

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal queryResult As IEnumerable(Of SecteurTva))
                MyBase.New()
                For Each tv As SecteurTva In queryResult
                    ' Add throws if the query result contains two sectors with the same id.
                    Me.Add(tv.IdSecteurTva, tv)
                Next
            End Sub

#Region "Sérialisation"

            ''' <summary>Constructeur privé pour la désérialisation.</summary>
            ''' <param name="info">Informations de sérialisation.</param>
            ''' <param name="context">Contexte de sérialisation.</param>
            Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
                            ByVal context As System.Runtime.Serialization.StreamingContext)

                MyBase.New(info, context)

            End Sub

            ''' <summary>Remplissage d'un <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> avec les données nécessaires pour désérialiser cet objet.</summary>
            ''' <param name="info">Informations de sérialisation.</param>
            ''' <param name="context">Contexte de sérialisation.</param>
            <System.Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo,
                                               ByVal context As System.Runtime.Serialization.StreamingContext)

                MyBase.GetObjectData(info, context)

            End Sub

#End Region

        End Class

        ''' <summary>
        ''' This cache is shared by all instances and stays filled until ResetDictionary is called.
        ''' </summary>
        Private Shared _DicTva As SecteurTvaDictionary

        ''' <summary>Dictionnaire des secteurs TVA chargés.</summary>
        Private Shared ReadOnly Property Dictionary() As SecteurTvaDictionary
            Get
                ' The dictionary is created lazily, so the first access after ResetDictionary
                ' starts from an empty cache.
                If _DicTva Is Nothing Then _DicTva = New SecteurTvaDictionary
                Return _DicTva
            End Get
        End Property

        ''' <summary>Charger les données d'un secteur TVA (utilisation du <see cref="Dictionary"></see> si disponible, mise à jour si nécessaire).</summary>
        ''' <param name="idTva">Identifiant du secteur TVA.</param>
        ''' <returns>Retourne une instance de la classe s'il existe, <c>Nothing</c> (<c>Null</c> en C#) sinon.</returns>
        Public Shared Function GetSecteurTva(ByVal idTva As Integer) As SecteurTva

            Dim tv As SecteurTva = Nothing
            ' On a cache hit, the cached instance itself is returned, so every caller shares that
            ' object. On a miss, one database load is made. An id that does not exist is never
            ' cached, so each lookup of it goes to the database again.
            If Dictionary.TryGetValue(idTva, tv) Then Return tv
            UpdateDictionary(idTva)
            If Dictionary.TryGetValue(idTva, tv) Then Return tv

            Return Nothing

        End Function

        ''' <summary>Retourner un booléen indiquant si un secteur TVa avec l'idenfiant souhaité existe.</summary>
        ''' <param name="idTva">Identifiant du secteur TVA</param>
        Public Shared Function SecteurTvaExists(ByVal idTva As Integer) As Boolean

            ' This follows the same rule as GetSecteurTva: a known id answers from the cache, and
            ' an unknown id costs one database read on each call.
            If Dictionary.ContainsKey(idTva) Then Return True
            UpdateDictionary(idTva)
            Return (Dictionary.ContainsKey(idTva))

        End Function

        ''' <summary>Mettre à jour le dictionnaire avec un nouvel élément éventuel retourné par <see cref="Load"></see>.</summary>
        ''' <param name="idTva">Identifiant du secteur TVA.</param>
        Private Shared Sub UpdateDictionary(ByVal idTva As Integer)

            Dim tv As SecteurTva = Load(idTva)
            ' Only a record that was found is added.
            If tv IsNot Nothing Then Dictionary.Add(idTva, tv)

        End Sub


        ''' <summary>Réinitialiser le dictionnaire.</summary>
        Public Shared Sub ResetDictionary()

            ' Every cached sector is dropped, and the next lookups reload from the database.
            _DicTva = Nothing

        End Sub

        ''' <summary>Réinialiser le dictionnaire.</summary>
        ''' <param name="idTva">Identifiant du secteur Tva à réinitialiser.</param>
        Private Shared Sub ResetDictionary(ByVal idTva As Integer)

            ' This does nothing if the cache has never been created.
            If _DicTva Is Nothing Then Exit Sub
            _DicTva.Remove(idTva)

        End Sub

#End Region

    End Class


#End Region

End Namespace
