Imports GallaTor.Objets.References

Namespace Objets
#Region "Montant"


    ''' <summary>
    ''' Représente un montant auquel sont associés des informations de TVA.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class Montant
        Inherits BaseMontant(Of Montant)

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur public par défaut.
        ''' </summary>
        Public Sub New()
            Call MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur par copie.
        ''' </summary>
        ''' <param name="mt">Le montant à copier.</param>
        Public Sub New(mt As IMontant)
            ' Vérifications
            If mt Is Nothing Then
                Throw New ArgumentNullException("mt")
            End If

            ' Takes any IMontant, so a MontantCvo can be copied into a plain Montant, which loses
            ' TotalUbe and the piece count.
            Call MyBase.Init(mt.HT, mt.Tva, mt.Ttc)
        End Sub

#End Region

#Region " Méthodes "

        Public Overrides Function Equals(obj As Object) As Boolean
            Return MyBase.Equals(obj)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return MyBase.GetHashCode()
        End Function

#Region " Op. algébriques "

        ''' <summary>
        ''' Ajoute deux montants.
        ''' </summary>
        ''' <param name="elt">Le montant à ajouter.</param>
        Public Overrides Sub Add(elt As Montant)
            ' Appléer la base
            MyBase.Add(elt)
        End Sub

        ''' <summary>
        ''' Soustrait un montant à l'instance.
        ''' </summary>
        ''' <param name="elt">Le montant à soustraire.</param>
        Public Overrides Sub Subtract(elt As Montant)
            ' Appléer la base
            MyBase.Subtract(elt)
        End Sub

#End Region

        ''' <summary>
        ''' txTva is a fraction, not a percentage: HT 100 at 0.2 gives Tva 20 and Ttc 120. Tva and
        ''' Ttc are overwritten and nothing is rounded: HT 10.33 at 0.055 gives Tva 0.56815.
        ''' </summary>
        Public Sub AppliqueTva(txTva As Decimal)
            Tva = HT * txTva
            Ttc = HT + Tva
        End Sub

#End Region

#Region " Operateurs "


        ''' <summary>
        ''' Shared Object.Equals: two Nothing operands are equal, one Nothing is not, otherwise the
        ''' overridden Equals decides.
        ''' </summary>
        Public Shared Operator =(mt1 As Montant, mt2 As Montant) As Boolean
            Return Montant.Equals(mt1, mt2)
        End Operator

        Public Shared Operator <>(mt1 As Montant, mt2 As Montant) As Boolean
            Return Not Montant.Equals(mt1, mt2)
        End Operator

        ''' <summary>
        ''' Works on a copy, so neither operand changes. A Nothing mt1 makes the copy constructor
        ''' throw ArgumentNullException.
        ''' </summary>
        Public Shared Operator +(mt1 As Montant, mt2 As Montant) As Montant
            Dim mt As New Montant(mt1)
            ' Additionner les montants
            mt.Add(mt2)
            ' Renvoyer le montant suivant existant associé
            Return mt
        End Operator

        Public Shared Operator -(mt1 As Montant, mt2 As Montant) As Montant
            Dim mt As New Montant(mt1)

            ' Additionner les montants
            mt.Subtract(mt2)

            ' Renvoyer le montant suivant existant associé
            Return mt
        End Operator


#End Region

    End Class

#End Region

#Region "Montant CVO"

    ''' <summary>
    ''' Représente un montant auquel sont associés des informations de TVA.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class MontantCvo
        Inherits BaseMontant(Of MontantCvo)

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur public par défaut.
        ''' </summary>
        Public Sub New()
            Call MyBase.New()

            TotalUbe = 0
            ' -1 marks the count as unset. NombrePieces then gives 0 or 1 depending on HT.
            _NbPieces = -1
        End Sub

        ''' <summary>
        ''' Constructeur par copie.
        ''' </summary>
        ''' <param name="mt">Le montant à copier.</param>
        Public Sub New(mt As MontantCvo)
            ' Vérifications
            If mt Is Nothing Then
                Throw New ArgumentNullException("mt")
            End If

            Call MyBase.Init(mt.HT, mt.Tva, mt.Ttc)
            Me.TotalUbe = mt.TotalUbe

            ' A copy never keeps the unset marker. With HT not 0, a zero count becomes 1; with HT
            ' 0, the count is 0.
            _NbPieces = If(mt.HasValue, If(mt.NombrePieces = 0, 1, mt.NombrePieces), 0)
        End Sub

#End Region

#Region " Méthodes "

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other As MontantCvo = TryCast(obj, MontantCvo)
            If other Is Nothing Then Return False

            ' Equal amounts, UBE total and raw piece count.
            Return MyBase.Equals(other) AndAlso TotalUbe = other.TotalUbe AndAlso _NbPieces = other._NbPieces
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Uses the raw field, so an unset count (-1) and an explicit 1 hash differently,
            ' though NombrePieces reports 1 for both.
            Return MyBase.GetHashCode() Xor TotalUbe.GetHashCode() Xor _NbPieces.GetHashCode()
        End Function

#Region " Op. algébriques "

        Private _NbPieces As Integer
        Private _TotalUbe As Decimal

        Public Property TotalUbe As Decimal
            Get
                Return _TotalUbe
            End Get
            Set(value As Decimal)
                _TotalUbe = value
            End Set
        End Property

        Public ReadOnly Property NombrePieces As Integer
            Get
                If _NbPieces < 0 Then
                    Return If(Not HasValue, 0, 1)
                End If
                Return _NbPieces
            End Get
        End Property

        ''' <summary>
        ''' Only HT counts. HT 0 with a non-zero Tva has no value.
        ''' </summary>
        Public ReadOnly Property HasValue As Boolean
            Get
                Return HT <> 0
            End Get
        End Property

        Public ReadOnly Property Montant As Montant
            Get
                ' A new plain Montant on each read. Changes to it do not reach this instance.
                Return New Montant(Me)
            End Get
        End Property

        Friend Sub SetNombrePieces(nbPieces As Integer)
            _NbPieces = nbPieces
        End Sub

        ''' <summary>
        ''' Ajoute deux montants.
        ''' </summary>
        ''' <param name="elt">Le montant à ajouter.</param>
        Public Overrides Sub Add(elt As MontantCvo)
            ' Vérification
            If elt Is Nothing Then
                Throw New ArgumentNullException("elt")
            End If

            ' The count is read before the base add: read after it, an unset count would already
            ' see the new HT and count elt twice. Pieces and UBE are added only when elt has a
            ' non-zero HT.
            Dim nbPiecesAvant As Integer = NombrePieces

            ' Appléer la base
            MyBase.Add(elt)

            If elt.HasValue Then
                ' Ajout du nombre de pièces
                _NbPieces = nbPiecesAvant + elt.NombrePieces

                ' Total de l'Ube 
                TotalUbe += elt.TotalUbe
            End If
        End Sub

        ''' <summary>
        ''' Soustrait un montant à l'instance.
        ''' </summary>
        ''' <param name="elt">Le montant à soustraire.</param>
        Public Overrides Sub Subtract(elt As MontantCvo)
            ' Vérification
            If elt Is Nothing Then
                Throw New ArgumentNullException("elt")
            End If

            ' As in Add, the count is read before the base changes HT.
            Dim nbPiecesAvant As Integer = NombrePieces

            ' Appléer la base
            MyBase.Subtract(elt)

            ' A count that drops below zero is read back by NombrePieces as the unset marker.
            If elt.HasValue Then
                ' Ajout du nombre de pièces
                _NbPieces = nbPiecesAvant - elt.NombrePieces

                ' Total de l'Ube 
                TotalUbe -= elt.TotalUbe
            End If
        End Sub


        ''' <summary>
        ''' Same rate rule as Montant.AppliqueTva.
        ''' </summary>
        Public Sub AppliqueTva(txTva As Decimal)
            Tva = HT * txTva
            Ttc = HT + Tva
        End Sub

#End Region

#End Region

#Region " Operateurs "

        Public Shared Operator =(mt1 As MontantCvo, mt2 As MontantCvo) As Boolean
            Return MontantCvo.Equals(mt1, mt2)
        End Operator

        Public Shared Operator <>(mt1 As MontantCvo, mt2 As MontantCvo) As Boolean
            Return Not MontantCvo.Equals(mt1, mt2)
        End Operator

        Public Shared Operator +(mt1 As MontantCvo, mt2 As MontantCvo) As MontantCvo
            Dim mt As New MontantCvo(mt1)
            ' Additionner les montants
            mt.Add(mt2)
            ' Renvoyer le montant suivant existant associé
            Return mt
        End Operator

        Public Shared Operator -(mt1 As MontantCvo, mt2 As MontantCvo) As MontantCvo
            Dim mt As New MontantCvo(mt1)

            ' Additionner les montants
            mt.Subtract(mt2)
            ' Renvoyer le montant suivant existant associé
            Return mt
        End Operator


#End Region

    End Class

#End Region

End Namespace
