Imports Lordaren.Core.Objets

Imports GallaTor.Extensions

Namespace Lordaren.InterServices.Objets

    ''' <summary>
    ''' Every property below is read-only with no setter, and the class cannot be inherited, so the
    ''' values read from the collection are fixed once the constructor returns.
    ''' </summary>
    Public NotInheritable Class OptionsComptabilite
        Private _CodeLogiciel As String
        Private _NumeroNationalEmetteur As String
        Private _ReleveIdentiteBancaire As String
        Private _Iban As String
        Private _Bic As String
        Private _DomiciliationRib As String
        Private _OrdreCheque As String
        Private _DateMajEtatRestes As DateTime
        Private _UserMajEtatRestes As String
        Private _NumEmetteurSepa As String
        Private _MuseCodeEtablissement As String
        ''' <summary>
        ''' As a Boolean this defaults to False, so a collection without "OCTA" gives the same
        ''' result as one holding "OCTA" = "0".
        ''' </summary>
        Private _UsesBellemex As Boolean
        Private _BellemexPrefixeCodeExterne As String

        ''' <summary>
        ''' Friend: this class is only built inside the assembly, from a parameter collection.
        ''' </summary>
        Friend Sub New(pCol As ComptabiliteParamCollection)
            ' Checking before the loop makes a missing collection fail with ArgumentNullException
            ' naming the parameter, instead of a NullReferenceException raised by For Each.
            If pCol Is Nothing Then
                Throw New ArgumentNullException("pCol")
            End If
            ' Every parameter code must be listed here, because an unknown code throws. If a code
            ' appears twice, the last value wins. Absent codes leave strings as Nothing, the date
            ' as DateTime.MinValue and UsesBellemex as False.
            For Each param As ComptabiliteParam In pCol
                ' Codes are matched exactly as stored, with no trimming. A padded code such as
                ' "LOGI " falls to Case Else and aborts construction.
                Select Case param.CodeParametre
                    Case "LOGI"
                        _CodeLogiciel = param.Valeur
                    Case "MDER"
                        ' TryParse uses the current culture. Text that cannot be parsed throws
                        ' instead of silently leaving DateTime.MinValue.
                        If Date.TryParse(param.Valeur, _DateMajEtatRestes) = False Then
                            ' The {0} placeholder receives the raw text, so the message shows the
                            ' exact value that failed to parse.
                            Throw New InvalidOperationException("Le paramètre de comptabilité 'MDER = {0}' ne peut être converti en format DateTime.".ToFormatInvariant(param.Valeur))
                        End If
                    Case "MUCE"
                        _MuseCodeEtablissement = param.Valeur
                    Case "MUER"
                        _UserMajEtatRestes = param.Valeur
                    Case "NEPA"
                        _NumeroNationalEmetteur = param.Valeur
                    Case "NRIB"
                        _ReleveIdentiteBancaire = param.Valeur
                    Case "OCTA"
                        ' Only the exact strings "1" and "0" are accepted. Values such as "true"
                        ' or " 1" throw.
                        Select Case param.Valeur
                            Case "1"
                                _UsesBellemex = True
                            Case "0"
                                _UsesBellemex = False
                            Case Else
                                Throw New InvalidOperationException("Le paramètre de comptabilité 'OCTA = {0}' ne peut être converti en format Boolean.".ToFormatInvariant(param.Valeur))
                        End Select
                    Case "OPCE"
                        _BellemexPrefixeCodeExterne = param.Valeur
                    Case "ORDR"
                        _OrdreCheque = param.Valeur
                    Case "SEPA"
                        _NumEmetteurSepa = param.Valeur
                    Case "DRIB"
                        _DomiciliationRib = param.Valeur
                    Case "BIC"
                        _Bic = param.Valeur
                    Case "IBAN"
                        _Iban = param.Valeur
                    Case Else
                        ' One unsupported code rejects the whole collection, even when every other
                        ' row is valid. The message carries both the code and the class name so
                        ' the missing Case is easy to locate.
                        Throw New InvalidOperationException("Le paramètre de comptabilité '{0}' ne pas pris en charge dans la classe '{1}'.".ToFormatInvariant(param.CodeParametre, "OptionsComptabilite"))
                End Select
            Next
        End Sub

        Public ReadOnly Property CodeLogiciel() As String
            Get
                Return _CodeLogiciel
            End Get
        End Property

        ''' <summary>
        ''' If "LOGI" is absent, CodeLogiciel is Nothing and all three checks return False.
        ''' </summary>
        Public ReadOnly Property EstComptabiliteMuse() As Boolean
            Get
                ' VB string "=" treats Nothing as an empty string, so a missing "LOGI" compares as
                ' False here rather than throwing. Because the three literals differ, at most one
                ' of these checks can be True. A code such as "SAGE" makes all three False.
                Return (CodeLogiciel = "MUSE")
            End Get
        End Property

        Public ReadOnly Property EstComptabiliteQualiac() As Boolean
            Get
                ' The match is exact: "QUAL" is True, while "QUALIAC" or "qual" give False.
                Return (CodeLogiciel = "QUAL")
            End Get
        End Property

        Public ReadOnly Property EstComptabiliteGDS() As Boolean
            Get
                Return (CodeLogiciel = "GDS")
            End Get
        End Property

        Public ReadOnly Property NumeroNationalEmetteur() As String
            Get
                Return _NumeroNationalEmetteur
            End Get
        End Property

        ''' <summary>
        ''' The bank fields here and below are returned exactly as supplied. The constructor does
        ''' not validate IBAN or BIC format, trim them, or check them against each other.
        ''' </summary>
        Public ReadOnly Property ReleveIdentiteBancaire() As String
            Get
                Return _ReleveIdentiteBancaire
            End Get
        End Property

        Public ReadOnly Property Iban() As String
            Get
                Return _Iban
            End Get
        End Property

        Public ReadOnly Property Bic() As String
            Get
                Return _Bic
            End Get
        End Property

        Public ReadOnly Property DomiciliationRib() As String
            Get
                Return _DomiciliationRib
            End Get
        End Property

        Public ReadOnly Property OrdreCheque() As String
            Get
                Return _OrdreCheque
            End Get
        End Property

        ''' <summary>
        ''' DateTime.MinValue comes back both when "MDER" was absent and when it parsed to that
        ''' value, so this property alone cannot tell the two apart.
        ''' </summary>
        Public ReadOnly Property DateMajEtatRestes() As DateTime
            Get
                Return _DateMajEtatRestes
            End Get
        End Property

        Public ReadOnly Property UserMajEtatRestes() As String
            Get
                Return _UserMajEtatRestes
            End Get
        End Property

        ''' <summary>
        ''' This comes from "SEPA" and is separate from NumeroNationalEmetteur ("NEPA"). Either can
        ''' be set without the other.
        ''' </summary>
        Public ReadOnly Property NumEmetteurSepa() As String
            Get
                Return _NumEmetteurSepa
            End Get
        End Property

        ''' <summary>
        ''' Nothing links this to EstComptabiliteMuse. "MUCE" is stored even when "LOGI" names
        ''' another software, and it can be Nothing when the MUSE check is True.
        ''' </summary>
        Public ReadOnly Property MuseCodeEtablissement() As String
            Get
                Return _MuseCodeEtablissement
            End Get
        End Property

        Public ReadOnly Property UsesBellemex() As Boolean
            Get
                Return _UsesBellemex
            End Get
        End Property

        ''' <summary>
        ''' This is set independently of UsesBellemex. It can be Nothing while UsesBellemex is True,
        ''' or hold a value while it is False.
        ''' </summary>
        Public ReadOnly Property BellemexPrefixeCodeExterne() As String
            Get
                Return _BellemexPrefixeCodeExterne
            End Get
        End Property

    End Class

End Namespace
