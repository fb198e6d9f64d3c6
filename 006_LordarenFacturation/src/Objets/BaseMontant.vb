Namespace Objets

    '''	<summary>
    ''' 	Classe de base pour les montants
    '''	</summary>
    <System.Serializable()>
    Public MustInherit Class BaseMontant(Of T As IMontant)
        Implements IMontant

#Region " Constructeurs "

        '''	<summary>
        ''' 	Constructeur par défaut
        '''	</summary>
        Protected Sub New()
            ' The zero amount goes through Init like any other amount.
            Me.New(0D, 0D, 0D)
        End Sub

        '''	<summary>
        ''' 	Constructeur
        '''	</summary>
        ''' 	<param name="ht">Hors Taxe</param>
        ''' 	<param name="tva">TVA</param>
        ''' 	<param name="ttc">Toute Taxe Comprise</param>
        Protected Sub New(ByVal ht As Decimal, _
        ByVal tva As Decimal, ByVal ttc As Decimal)
            ' The three parts are stored as given, with no check that HT plus Tva equals Ttc.
            Init(ht, tva, ttc)
        End Sub

        '''	<summary>
        ''' 	Initialiser l'instance
        '''	</summary>
        ''' 	<param name="ht">Hors Taxe</param>
        ''' 	<param name="tva">TVA</param>
        ''' 	<param name="ttc">Toute Taxe Comprise</param>
        Protected Sub Init(ByVal ht As Decimal, _
        ByVal tva As Decimal, ByVal ttc As Decimal)
            Me.HT = ht
            Me.Tva = tva
            Me.Ttc = ttc
        End Sub

#End Region

#Region " Méthodes "

        '''	<summary>
        ''' 	Déterminer l'égalité avec un autre objet
        '''	</summary>
        ''' 	<param name="obj">Objet à comparer à l'instance</param>
        ''' 	<returns>True si l'objet en paramètre est égal à l'instance courante</returns>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Not TypeOf obj Is BaseMontant(Of T) Then Return False
            Dim other As BaseMontant(Of T) = DirectCast(obj, BaseMontant(Of T))
            Return (Me.HT = other.HT AndAlso Me.Tva = other.Tva AndAlso Me.Ttc = other.Ttc)
        End Function

        '''	<summary>
        ''' 	Retourner la valeur du hashcode de l'instance
        '''	</summary>
        ''' 	<returns>Une valeure de type Integer</returns>
        Public Overrides Function GetHashCode() As Integer
            Return _
            Me.HT.GetHashCode Xor _
            Me.Tva.GetHashCode Xor _
            Me.Ttc.GetHashCode
        End Function

        '''	<summary>
        ''' 	Ajouter un montant
        '''	</summary>
        ''' 	<param name="elt">Montant à ajouter</param>
        Public Overridable Sub Add(ByVal elt As T)
            ' Each part is added on its own and Ttc is not recomputed. Example: (100, 20, 120)
            ' plus (50, 10, 60) gives (150, 30, 180). A sum beyond Decimal's range throws
            ' OverflowException.
            Me.HT += elt.HT
            Me.Tva += elt.Tva
            Me.Ttc += elt.Ttc
        End Sub

        '''	<summary>
        ''' 	Soustraire un montant
        '''	</summary>
        ''' 	<param name="elt">Montant à soustraire</param>
        Public Overridable Sub Subtract(ByVal elt As T)
            ' Each part is subtracted on its own, and the results may go below zero.
            Me.HT -= elt.HT
            Me.Tva -= elt.Tva
            Me.Ttc -= elt.Ttc
        End Sub

#End Region

#Region " Propriétés "

        Private _HT As Decimal
        '''	<summary>
        ''' 	HT
        '''	</summary>
        Public Property HT() As Decimal _
        Implements IMontant.HT
            Get
                Return (Me._HT)
            End Get
            Set(ByVal value As Decimal)
                Me._HT = value
            End Set
        End Property


        Private _Tva As Decimal
        '''	<summary>
        ''' 	Tva
        '''	</summary>
        Public Property Tva() As Decimal _
        Implements IMontant.Tva
            Get
                Return (Me._Tva)
            End Get
            Set(ByVal value As Decimal)
                Me._Tva = value
            End Set
        End Property


        Private _Ttc As Decimal
        '''	<summary>
        ''' 	Ttc
        '''	</summary>
        Public Property Ttc() As Decimal _
        Implements IMontant.Ttc
            Get
                Return (Me._Ttc)
            End Get
            Set(ByVal value As Decimal)
                Me._Ttc = value
            End Set
        End Property


#End Region

    End Class

End Namespace
