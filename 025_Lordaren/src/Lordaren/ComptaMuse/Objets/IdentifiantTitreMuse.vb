' Identifies a Muse title by an accounting code, an establishment, a liquidation type, an exercice
' (an Annee), a Muse accounting code, a mandate number, a liquidation journal and a liquidation
' number, and derives text keys from these parts. Init sets all fields once from the constructors,
' and they are read-only after that. Deserialization refills them in the same order they were
' written. Libelle drives equality, hashing, ToString and ordering, so every comparison ignores
' the journal and the liquidation number. The lettrage keys leave out the accounting code, and two
' of them shift the mandate number by an offset chosen from the resolved Comptabilite.
Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.References

Namespace Lordaren.ComptaMuse.Objets

#Region " IdentifiantTitreMuse "

    ''' <summary>Représente l'identifiant permettant d'identifier un titre Muse</summary>
    ''' <remarks>Pas de synchro BDD à ce niveau.
    ''' Le lettrage spécifique été mis à part ici, cette classe doit permettre d'identifier n'importe quel titre Muse, quelque soit son type de comptabilité.</remarks>
    <Serializable()> _
    Public NotInheritable Class IdentifiantTitreMuse : Inherits GallaTor.Objets.Core.SerializableObject
        Implements GallaTor.Objets.Core.ICopyable(Of IdentifiantTitreMuse), IComparable(Of IdentifiantTitreMuse)

#Region " Fields "

        ''' <summary>
        ''' Holds only the accounting identifier string, not the Comptabilite object; the
        ''' Comptabilite property resolves it again on each read.
        ''' </summary>
        Private _CdCompta As String ' CdComptabilite
        Private _TypeLiquidation As String
        Private _Exercice As Annee 'EXERCI
        Private _CodeComptabiliteMuse As String 'COCOMP
        Private _NumeroMandat As Integer 'NUMAND
        Private _CodeEtablissement As String 'COETAB
        Private _JournalLiquidation As String 'JOLIQU
        Private _NumeroLiquidation As Integer 'NOLIQU

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Copies every part of another identifier but attaches it to the given accounting, so the
        ''' same title can be rekeyed under another accounting; throws if idTitre is Nothing, while
        ''' a Nothing compta is accepted.
        ''' </summary>
        Public Sub New(compta As Comptabilite, idTitre As IdentifiantTitreMuse)
            If idTitre Is Nothing Then Throw New ArgumentNullException("idTitre")
            Init(compta, idTitre.CodeEtablissement, idTitre.TypeLiquidation, idTitre.Exercice, idTitre.CodeComptabiliteMuse, idTitre.JournalLiquidation, idTitre.NumeroLiquidation, idTitre.NumeroMandat)
        End Sub

        Public Sub New(compta As Comptabilite, codeEtablissement As String, typeLiquidation As String, _
                       exercice As Annee, codeComptabilite As String, numMandat As Integer)
            ' For callers without a liquidation, the journal is fixed to "XX" and the liquidation
            ' number to -1; neither part enters Libelle, so such an identifier equals one built
            ' with real liquidation values and the same other parts.
            Me.Init(compta, codeEtablissement, typeLiquidation, exercice, codeComptabilite, "XX", -1, numMandat)
        End Sub

        Public Sub New(compta As Comptabilite, codeEtablissement As String, typeLiquidation As String, _
                       exercice As Annee, codeComptabilite As String, journLiquidation As String, _
                       numLiquidation As Integer, numMandat As Integer)
            Me.Init(compta, codeEtablissement, typeLiquidation, exercice, codeComptabilite, journLiquidation, numLiquidation, numMandat)
        End Sub

        Private Sub Init(compta As Comptabilite, codeEtablissement As String, typeLiquidation As String, _
                         exercice As Annee, codeComptabilite As String, journLiquidation As String, _
                         numLiquidation As Integer, numMandat As Integer)
            ' Every string part except the accounting is mandatory because Libelle and the
            ' lettrage keys format them; the numbers are not range-checked, so a negative mandate
            ' number is stored as given.
            If codeEtablissement Is Nothing Then Throw New ArgumentNullException("codeEtablissement")
            If typeLiquidation Is Nothing Then Throw New ArgumentNullException("typeLiquidation")
            If exercice Is Nothing Then Throw New ArgumentNullException("exercice")
            If codeComptabilite Is Nothing Then Throw New ArgumentNullException("codeComptabilite")
            If journLiquidation Is Nothing Then Throw New ArgumentNullException("journLiquidation")

            ' A Nothing compta is stored as an empty code rather than rejected.
            Me._CdCompta = If(compta Is Nothing, String.Empty, compta.IdComptabilite)
            Me._CodeEtablissement = codeEtablissement
            Me._TypeLiquidation = typeLiquidation
            Me._Exercice = exercice
            Me._CodeComptabiliteMuse = codeComptabilite
            Me._JournalLiquidation = journLiquidation
            Me._NumeroLiquidation = numLiquidation
            Me._NumeroMandat = numMandat
        End Sub

        ''' <summary>
        ''' Restoration of the fields is left entirely to the base constructor.
        ''' </summary>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the eight fields in a fixed order after the base data, and
        ''' InternalDeserializeOwnedData reads them back in exactly that order with matching types,
        ''' so adding, removing or reordering a field means changing both methods together, and data
        ''' written before the change will no longer read correctly.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(Me._CdCompta)
            writer.WriteOptimized(Me._TypeLiquidation)
            writer.WriteObject(Me._Exercice)
            writer.WriteOptimized(Me._CodeComptabiliteMuse)
            writer.WriteOptimized(Me._NumeroMandat)
            writer.WriteOptimized(Me._CodeEtablissement)
            writer.WriteOptimized(Me._JournalLiquidation)
            writer.WriteOptimized(Me._NumeroLiquidation)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                Me._CdCompta = .ReadOptimizedString()
                Me._TypeLiquidation = .ReadOptimizedString()
                ' Exercice is written as a general object, so it is read back as Object and cast;
                ' anything else at this position in the stream fails here with an
                ' InvalidCastException.
                Me._Exercice = DirectCast(.ReadObject(), Annee)
                Me._CodeComptabiliteMuse = .ReadOptimizedString()
                Me._NumeroMandat = .ReadOptimizedInt32()
                Me._CodeEtablissement = .ReadOptimizedString()
                Me._JournalLiquidation = .ReadOptimizedString()
                Me._NumeroLiquidation = .ReadOptimizedInt32()
            End With
        End Sub

#End Region

#Region " Méthodes overridables "

        ''' <summary>
        ''' Hashing on Libelle keeps GetHashCode consistent with Equals, since both depend only on
        ''' that string, which itself goes through the Comptabilite lookup.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return Me.Libelle.GetHashCode()
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            ' Requires the exact same runtime type; two identifiers are then equal when their
            ' Libelle strings match, even if their journal or liquidation number differ.
            If obj Is Nothing OrElse obj.GetType IsNot Me.GetType Then
                Return False
            Else
                Return (Me.Libelle = DirectCast(obj, IdentifiantTitreMuse).Libelle)
            End If
        End Function

        Public Overrides Function ToString() As String
            Return Me.Libelle
        End Function

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Delegates the copy to the base CopyCore and casts the result back to this type.
        ''' </summary>
        Public Function Copy() As IdentifiantTitreMuse Implements GallaTor.Objets.Core.ICopyable(Of IdentifiantTitreMuse).Copy
            Return DirectCast(MyBase.CopyCore(), IdentifiantTitreMuse)
        End Function

        Public Function CompareTo(other As IdentifiantTitreMuse) As Integer Implements IComparable(Of IdentifiantTitreMuse).CompareTo
            If other Is Nothing Then Throw New ArgumentNullException("other")
            ' Orders by Libelle ignoring case, so the text order is accounting, establishment,
            ' Muse accounting code, liquidation type, exercice and mandate number; a Nothing other
            ' throws, and the comparison operators below inherit that throw.
            Return String.Compare(Me.Libelle, other.Libelle, StringComparison.OrdinalIgnoreCase)
        End Function

#End Region

#Region " Accesseurs "

        Public ReadOnly Property Libelle() As String
            Get
                ' Each read performs the Comptabilite lookup; when it yields Nothing, the first
                ' segment is the literal [N/A] instead of an accounting identifier, e.g.
                ' accounting CAB, establishment E1, Muse code C1 and type T give CAB-E1-C1-T-
                ' followed by the exercice and the seven-character mandate number.
                Dim compta As Comptabilite = Me.Comptabilite
                If compta Is Nothing Then
                    Return "{0}-{1}-{2}-{3}-{4}-{5}".ToFormatInvariant("[N/A]", Me._CodeEtablissement, Me._CodeComptabiliteMuse, Me._TypeLiquidation, Me._Exercice.Notation4Chiffres, Me._NumeroMandat.ToNumberFixedString(7))
                Else
                    Return "{0}-{1}-{2}-{3}-{4}-{5}".ToFormatInvariant(compta.IdComptabilite, Me._CodeEtablissement, Me._CodeComptabiliteMuse, Me._TypeLiquidation, Me._Exercice.Notation4Chiffres, Me._NumeroMandat.ToNumberFixedString(7))
                End If
            End Get
        End Property

        ''' <summary>Retourne le lettrage normalisé de la liquidation</summary>
        Public ReadOnly Property Lettrage() As String
            Get
                ' Unlike Libelle, this key omits the accounting and the establishment and puts the
                ' exercice before the Muse accounting code; both specialised lettrage properties
                ' fall back to it.
                Return "{0}-{1}-{2}-{3}".ToFormatInvariant(Me._TypeLiquidation, Me._Exercice.Notation4Chiffres, Me._CodeComptabiliteMuse, Me._NumeroMandat.ToNumberFixedString(7))
            End Get
        End Property

        ''' <summary>Retourne le lettrage des liquidations CARA pour leur traitement</summary>
        Public ReadOnly Property LettrageCARA() As String
            Get
                Dim compta As Comptabilite = Me.Comptabilite
                If compta Is Nothing Then Return Me.Lettrage

                ' Accountings CAB, CAH and CRA shift the mandate number by a fixed offset before
                ' formatting, so mandate 42 becomes 6700042 for CAB, 6800042 for CAH and 9900042
                ' for CRA; any other accounting, CAR included, falls back to the plain Lettrage.
                Select Case compta.IdComptabilite
                    Case "CAB"
                        Return "{0}-{1}-{2}-{3}".ToFormatInvariant(Me._TypeLiquidation, Me._Exercice.Notation4Chiffres, Me._CodeComptabiliteMuse, (Me._NumeroMandat + 6700000).ToNumberFixedString(7))
                    Case "CAH"
                        Return "{0}-{1}-{2}-{3}".ToFormatInvariant(Me._TypeLiquidation, Me._Exercice.Notation4Chiffres, Me._CodeComptabiliteMuse, (Me._NumeroMandat + 6800000).ToNumberFixedString(7))
                    Case "CRA"
                        Return "{0}-{1}-{2}-{3}".ToFormatInvariant(Me._TypeLiquidation, Me._Exercice.Notation4Chiffres, Me._CodeComptabiliteMuse, (Me._NumeroMandat + 9900000).ToNumberFixedString(7))
                    Case Else
                        Return Me.Lettrage
                End Select
            End Get
        End Property

        ''' <summary>Retourne le lettrage des liquidations CA IdLaitières 47 pour le traitement des lettrages</summary>
        Public ReadOnly Property LettrageCAIA() As String
            Get
                Dim compta As Comptabilite = Me.Comptabilite
                If compta Is Nothing Then Return Me.Lettrage

                ' Same rule as LettrageCARA except that CAR is shifted like CAB, so mandate 42
                ' under CAR gives 6700042 here but stays unshifted in LettrageCARA.
                Select Case compta.IdComptabilite
                    Case "CAB", "CAR"
                        Return "{0}-{1}-{2}-{3}".ToFormatInvariant(Me._TypeLiquidation, Me._Exercice.Notation4Chiffres, Me._CodeComptabiliteMuse, (Me._NumeroMandat + 6700000).ToNumberFixedString(7))
                    Case "CAH"
                        Return "{0}-{1}-{2}-{3}".ToFormatInvariant(Me._TypeLiquidation, Me._Exercice.Notation4Chiffres, Me._CodeComptabiliteMuse, (Me._NumeroMandat + 6800000).ToNumberFixedString(7))
                    Case "CRA"
                        Return "{0}-{1}-{2}-{3}".ToFormatInvariant(Me._TypeLiquidation, Me._Exercice.Notation4Chiffres, Me._CodeComptabiliteMuse, (Me._NumeroMandat + 9900000).ToNumberFixedString(7))
                    Case Else
                        Return Me.Lettrage
                End Select
            End Get
        End Property

#End Region

#Region " Propriétés "

        Public ReadOnly Property CodeEtablissement() As String
            Get
                Return Me._CodeEtablissement
            End Get
        End Property

        Public ReadOnly Property Comptabilite() As Comptabilite
            Get
                ' Not cached: each access resolves the stored code through
                ' Comptabilite.GetComptabilite, and Libelle, the lettrage properties and therefore
                ' equality all depend on it.
                Return Comptabilite.GetComptabilite(Me._CdCompta)
            End Get
        End Property

        ''' <summary>
        ''' Returns the raw stored accounting code, which is empty when no accounting was given,
        ''' without the lookup done by Comptabilite.
        ''' </summary>
        Public ReadOnly Property CodeComptabilite() As String
            Get
                Return Me._CdCompta
            End Get
        End Property

        Public ReadOnly Property TypeLiquidation() As String
            Get
                Return Me._TypeLiquidation
            End Get
        End Property

        Public ReadOnly Property Exercice() As Annee
            Get
                Return Me._Exercice
            End Get
        End Property

        ''' <summary>MUSE: Code comptabilité</summary>
        Public ReadOnly Property CodeComptabiliteMuse() As String
            Get
                Return Me._CodeComptabiliteMuse
            End Get
        End Property

        ''' <summary>MUSE: Jour de la liquidation</summary>
        Public ReadOnly Property JournalLiquidation() As String
            Get
                Return Me._JournalLiquidation
            End Get
        End Property

        ''' <summary>MUSE: Numéro de la liquidation</summary>
        Public ReadOnly Property NumeroLiquidation() As Integer
            Get
                Return Me._NumeroLiquidation
            End Get
        End Property

        ''' <summary>Numéro du mandat</summary>
        Public ReadOnly Property NumeroMandat() As Integer
            Get
                Return Me._NumeroMandat
            End Get
        End Property

#End Region

#Region " Opérateurs "

        Public Shared Operator =(id1 As IdentifiantTitreMuse, id2 As IdentifiantTitreMuse) As Boolean
            ' Handles Nothing on either side before calling Equals, so two Nothing references are
            ' equal and Nothing never equals an instance.
            If id1 Is Nothing And id2 Is Nothing Then
                Return True
            ElseIf id1 Is Nothing Or id2 Is Nothing Then
                Return False
            Else
                Return id1.Equals(id2)
            End If
        End Operator

        Public Shared Operator <>(id1 As IdentifiantTitreMuse, id2 As IdentifiantTitreMuse) As Boolean
            If id1 Is Nothing And id2 Is Nothing Then
                Return False
            ElseIf id1 Is Nothing Or id2 Is Nothing Then
                Return True
            Else
                Return Not id1.Equals(id2)
            End If
        End Operator

        ''' <summary>
        ''' Nothing sorts before any instance: Nothing &lt; instance is true and Nothing &lt;
        ''' Nothing is false; an instance compared with Nothing reaches CompareTo and throws
        ''' ArgumentNullException.
        ''' </summary>
        Public Shared Operator <(id1 As IdentifiantTitreMuse, id2 As IdentifiantTitreMuse) As Boolean
            If id1 IsNot Nothing Then
                Return id1.CompareTo(id2) < 0
            End If
            Return id2 IsNot Nothing
        End Operator

        Public Shared Operator <=(id1 As IdentifiantTitreMuse, id2 As IdentifiantTitreMuse) As Boolean
            ' Nothing is less than or equal to anything, Nothing included; an instance compared
            ' with Nothing throws through CompareTo.
            Return id1 Is Nothing OrElse id1.CompareTo(id2) <= 0
        End Operator

        Public Shared Operator >(id1 As IdentifiantTitreMuse, id2 As IdentifiantTitreMuse) As Boolean
            ' Nothing is never greater; an instance compared with Nothing throws through
            ' CompareTo.
            Return id1 IsNot Nothing AndAlso id1.CompareTo(id2) > 0
        End Operator

        Public Shared Operator >=(id1 As IdentifiantTitreMuse, id2 As IdentifiantTitreMuse) As Boolean
            ' Nothing >= Nothing is true and Nothing >= instance is false; an instance compared
            ' with Nothing throws through CompareTo.
            If id1 IsNot Nothing Then
                Return id1.CompareTo(id2) >= 0
            End If
            Return id2 Is Nothing
        End Operator

#End Region

    End Class

#End Region

End Namespace
