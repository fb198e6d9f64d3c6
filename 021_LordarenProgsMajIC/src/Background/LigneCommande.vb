' Reads the program's command-line switches into three settings: the program to run, a message
' flag, and a list of mail recipients. Each argument is examined on its own by the overridden
' decoding hook. An argument with an unknown prefix is ignored. A later switch of the same kind
' replaces an earlier one.
Namespace Background

#Region " Ligne de commande "

    '''<summary>Classe servant de décodeur de la ligne de commande.</summary>
    Friend NotInheritable Class LigneCommande
        Inherits GallaTor.Common.BaseLigneCommande

        Private _Programme As String
        Private _Message As Boolean
        ''' <summary>
        ''' Stays Nothing unless a "/E:" switch carries a non-blank value, so AvecCourriel is true
        ''' only in that case.
        ''' </summary>
        Private _Courriel As IEnumerable(Of String)

#Region " Constructeur(s) "

        '''<summary>Constructeur pour la gestion des paramètres de ligne de commande.</summary>
        ''' <param name="args">arguments</param>
        Public Sub New(ByVal ParamArray args() As String)
            MyBase.New(args)
        End Sub

#End Region

#Region " Accesseurs de propriétés "

        Public ReadOnly Property Programme() As String
            Get
                Return _Programme
            End Get
        End Property

        Public ReadOnly Property Message() As Boolean
            Get
                Return _Message
            End Get
        End Property

        Public ReadOnly Property Courriel() As IEnumerable(Of String)
            Get
                Return _Courriel
            End Get
        End Property

        Public ReadOnly Property AvecCourriel() As Boolean
            Get
                Return Me.Courriel IsNot Nothing
            End Get
        End Property

#End Region

#Region " Décodage des arguments "

        ''' <summary>Lecture de la ligne de commande et attributation aux propriétés.</summary>
        ''' <param name="index">index de l'argument</param>
        ''' <param name="argument">valeur de l'argument</param>
        Protected Overrides Sub DecodeArgument(ByVal index As Integer, ByVal argument As String)

            ' Padding with five spaces lets Substring(0, 3) succeed on short arguments: "/M"
            ' becomes "/M     ", its first three characters trimmed give "/M", which matches the
            ' case below.
            Dim argumentAnalyse As String = String.Concat(argument, New String(" "c, 5))
            Dim identifiantArgument As String = argumentAnalyse.Substring(0, 3).Trim

            ' Matching is case-sensitive and uses only the first three characters, so "/p:X" or
            ' "/Mx" match no case and are ignored.
            Select Case identifiantArgument
                Case "/P:" '/Prog
                    ' For example "/P:ABC" pads to "/P:ABC     " and yields "ABC". A bare "/P:"
                    ' yields an empty string.
                    _Programme = argumentAnalyse.Substring(3).Trim
                Case "/M"
                    _Message = True
                Case "/-M"
                    _Message = False
                Case "/E:"
                    Dim adresses As String = argumentAnalyse.Substring(3).Trim
                    ' The split keeps empty entries, so "a;;b" gives three items; "/E:" with only
                    ' spaces clears the list to Nothing.
                    _Courriel = If(String.IsNullOrWhiteSpace(adresses),
                                    Nothing,
                                    adresses.Split(";"c))
            End Select
        End Sub

#End Region

    End Class

#End Region

End Namespace
