' Declares mail-merge descriptors for livestock letters and order forms, each a sealed subclass of
' ElevageBaseArchivePublipostage(Of Cheptel). The classes share the same code and differ only in
' the constants they return: model code, title, document type and year bounds. Every class loads
' its entity the same way, by casting the history record to EditHistoElevage and returning its
' LinkedCheptel, and every class reports the same organisme code from DalteRioGlobals. Each
' parameterless constructor forwards a fixed year 1950 to the year constructor and is marked
' Obsolete, so direct calls draw a compiler warning. Adding a document means copying a class and
' changing its constants.
Imports Lordaren.Facturation
Imports GallaTor.Objets.Editions

#Region "Cheptel"

Namespace Global.Lordaren.Elevage.Editions.Publipostages.DalteRio
    ''' <summary>
    ''' Représente un bon de commande PT envoyé aux éleveurs ovins/caprins.
    ''' </summary>
    Public NotInheritable Class OvinCaprinBonCommandePT
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Instanciation"

        ''' <summary>
        ''' Obsolete makes direct use of this constructor a compiler warning; it builds the object
        ''' through the year overload with the fixed year 1950.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        ''' <summary>
        ''' The year is handed unchanged to the base class.
        ''' </summary>
        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Propriétés spécifiques"

        ''' <summary>
        ''' The base passes in an edit history entry and expects the cheptel it concerns; CType
        ''' raises InvalidCastException when the entry is not an EditHistoElevage.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            ' Without this check a null entry would pass through CType as Nothing and fail later
            ' on LinkedCheptel with a less precise error.
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            Return CType(edit, Editions.EditHistoElevage).LinkedCheptel
        End Function

        ''' <summary>
        ''' Each class in this file returns a distinct model code; this value is what separates this
        ''' form from OvinCaprinBonCommandePTAvant2008, which shares its type, years and organisme.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 1005
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ovins/Caprins - Bon de commande (PT)"
            End Get
        End Property

        ''' <summary>
        ''' Six classes here report BonCommandeOvinCaprin, so the type alone does not identify one
        ''' ovine/caprine form.
        ''' </summary>
        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.BonCommandeOvinCaprin
            End Get
        End Property

        ''' <summary>
        ''' Bounds 2007 and 2008 are passed to GetAnnees; four other ovine/caprine forms and the
        ''' porcine order form use the same pair.
        ''' </summary>
        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                Return GallaTor.Objets.References.Annee.GetAnnees(2007, 2008)
            End Get
        End Property

        ''' <summary>
        ''' Every class in this file returns this same organisme constant.
        ''' </summary>
        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Lordaren.Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Représente un bon de commande PT envoyé aux éleveurs ovins/caprins (avant 01/07/2008).
    ''' </summary>
    Public NotInheritable Class OvinCaprinBonCommandePTAvant2008
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Instanciation"

        ''' <summary>
        ''' Same forwarding as the other parameterless constructors: year 1950 through the Annee
        ''' overload, with an Obsolete warning on direct use.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Propriétés spécifiques"

        ''' <summary>
        ''' Same cast and null rule as the other LoadEntity overrides in this file.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            Return CType(edit, Editions.EditHistoElevage).LinkedCheptel
        End Function

        ''' <summary>
        ''' Code 1001 is the only value that differs from OvinCaprinBonCommandePT apart from the
        ''' title.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 1001
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ovins/Caprins - Bon de commande (PT) (avant 01/07/2008)"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.BonCommandeOvinCaprin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Same 2007 to 2008 bounds as the newer PT form.
                Return GallaTor.Objets.References.Annee.GetAnnees(2007, 2008)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Lordaren.Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Représente une attribution d'indicatifs pour le marquage porcin.
    ''' </summary>
    Public NotInheritable Class PorcinAttributionMarquage
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Instanciation"

        ''' <summary>
        ''' Forwards the fixed year 1950 like every parameterless constructor here; Obsolete flags
        ''' direct calls.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Propriétés spécifiques"

        ''' <summary>
        ''' The entry must be an EditHistoElevage; its LinkedCheptel is returned as is.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            Return CType(edit, Editions.EditHistoElevage).LinkedCheptel
        End Function

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' Porcine documents use codes starting with 2; this letter's code is unique in the
                ' file.
                Return 2901
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Porcs - Attribution Indicatif Marquage Porcin"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                ' All letters in this file use DiversPorcin. Only order forms use a BonCommande
                ' type.
                Return TypeDocEdit.DiversPorcin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Only this class passes 2006 and 2008 as bounds.
                Return GallaTor.Objets.References.Annee.GetAnnees(2006, 2008)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Lordaren.Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

#End Region

    End Class

#Region "Cheptel Porcin"

    ''' <summary>
    ''' Représente un bon de commande pour la fourniture de matériel pour les éleveurs porcins.
    ''' </summary>
    Public NotInheritable Class PorcinBonCommandeEleveur
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Instanciation"

        ''' <summary>
        ''' Builds through the year overload with the fixed year 1950.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Propriétés spécifiques"

        ''' <summary>
        ''' Null is rejected first; any other entry type fails in the CType cast.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            Return CType(edit, Editions.EditHistoElevage).LinkedCheptel
        End Function

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' The porcine order form's code, distinct from the porcine letters' 2901 to 2903.
                Return 2001
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Porcs - Bon de commande matériel"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                ' This is the only class here typed BonCommandePorcin. All ovine/caprine
                ' order forms use BonCommandeOvinCaprin.
                Return TypeDocEdit.BonCommandePorcin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Shares the 2007 to 2008 bounds with most ovine/caprine forms rather than with
                ' the porcine letters.
                Return GallaTor.Objets.References.Annee.GetAnnees(2007, 2008)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Lordaren.Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Représente une lettre d'information sur la réforme de l'élevage porcin en 2005.
    ''' </summary>
    Public NotInheritable Class PorcinLettreInformationReforme2005
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Instanciation"

        ''' <summary>
        ''' Forwards year 1950 to the Annee overload; Obsolete warns on direct use.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Propriétés spécifiques"

        ''' <summary>
        ''' Returns the cheptel linked to the history entry after the same null check and cast.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            Return CType(edit, Editions.EditHistoElevage).LinkedCheptel
        End Function

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' One of three DiversPorcin letters, told apart from the others by this code and
                ' the title.
                Return 2902
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Porcs - Information réforme 2005"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.DiversPorcin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Both bounds are 2006, a single year.
                Return GallaTor.Objets.References.Annee.GetAnnees(2006, 2006)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Lordaren.Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Représente une lettre Recensement de l'élevage porcin
    ''' </summary>
    Public NotInheritable Class PorcinRecensement
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Instanciation"

        ''' <summary>
        ''' Forwards year 1950 to the Annee overload; Obsolete warns on direct use.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Propriétés spécifiques"

        ''' <summary>
        ''' Same entity loading as every class here: cast, then LinkedCheptel.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            Return CType(edit, Editions.EditHistoElevage).LinkedCheptel
        End Function

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' Third DiversPorcin letter code, after 2901 and 2902.
                Return 2903
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Porcs - Recensement Activité Elevage Porcin"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.DiversPorcin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Both bounds are 2005, the earliest year used in this file.
                Return GallaTor.Objets.References.Annee.GetAnnees(2005, 2005)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Lordaren.Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

#End Region

    End Class

#End Region

#Region "Cheptel Ovin/Caprin"

    ''' <summary>
    ''' Représente un bon de commande envoyé aux nouveaux eleveurs ovins/caprins.
    ''' </summary>
    Public NotInheritable Class OvinCaprinBonCommandeNV
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Instanciation"

        ''' <summary>
        ''' Forwards year 1950 to the Annee overload; Obsolete warns on direct use.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Propriétés spécifiques"

        ''' <summary>
        ''' The cast requires an EditHistoElevage entry; null is refused first.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            Return CType(edit, Editions.EditHistoElevage).LinkedCheptel
        End Function

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' Ovine/caprine forms use codes starting with 1; this one is not shared.
                Return 1004
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ovins/Caprins - Bon de commande (Nouveaux éleveurs)"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.BonCommandeOvinCaprin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Same 2007 to 2008 bounds as the other ovine/caprine order forms except TipTag.
                Return GallaTor.Objets.References.Annee.GetAnnees(2007, 2008)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Lordaren.Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Représente un bon de commande envoyé aux eleveurs ovins/caprins de chèvres naines et moutons d'ouessant.
    ''' </summary>
    Public NotInheritable Class OvinCaprinBonCommandeNA
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Instanciation"

        ''' <summary>
        ''' Forwards year 1950 to the Annee overload; Obsolete warns on direct use.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Propriétés spécifiques"

        ''' <summary>
        ''' Same null check and cast to EditHistoElevage as the other overrides.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            Return CType(edit, Editions.EditHistoElevage).LinkedCheptel
        End Function

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' Separates this form from OvinCaprinBonCommandeNAAvant2008, which has code 1003
                ' but the same type and years.
                Return 1007
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ovins/Caprins - Bon de commande (Chèvres naines et moutons Ouessant)"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.BonCommandeOvinCaprin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Same bounds as the matching pre-2008 form.
                Return GallaTor.Objets.References.Annee.GetAnnees(2007, 2008)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Lordaren.Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Représente un bon de commande envoyé aux eleveurs ovins/caprins de chèvres naines et moutons d'ouessant (avant 01/07/2008).
    ''' </summary>
    Public NotInheritable Class OvinCaprinBonCommandeNAAvant2008
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Instanciation"

        ''' <summary>
        ''' Forwards year 1950 to the Annee overload; Obsolete warns on direct use.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Propriétés spécifiques"

        ''' <summary>
        ''' Returns LinkedCheptel from the cast history entry.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            Return CType(edit, Editions.EditHistoElevage).LinkedCheptel
        End Function

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' Only the code and the title's date suffix differ from OvinCaprinBonCommandeNA.
                Return 1003
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ovins/Caprins - Bon de commande (Chèvres naines et moutons Ouessant) (avant 01/07/2008)"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.BonCommandeOvinCaprin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Bounds 2007 and 2008, identical to the newer NA form.
                Return GallaTor.Objets.References.Annee.GetAnnees(2007, 2008)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Lordaren.Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Représente un bon de commande TipTag envoyé aux éleveurs ovins/caprins.
    ''' </summary>
    Public NotInheritable Class OvinCaprinBonCommandeTipTag
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Instanciation"

        ''' <summary>
        ''' Forwards year 1950 to the Annee overload; Obsolete warns on direct use.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Propriétés spécifiques"

        ''' <summary>
        ''' Null is rejected, then the entry is cast and its cheptel returned.
        ''' </summary>
        Protected Overrides Function LoadEntity(edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
            Return CType(edit, Editions.EditHistoElevage).LinkedCheptel
        End Function

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' The highest ovine/caprine code in this file, unique to the TipTag form.
                Return 1009
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ovins/Caprins - Bon de commande (TipTag)"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.BonCommandeOvinCaprin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Both bounds are 2008, so this is the only ovine/caprine form limited to one
                ' year.
                Return GallaTor.Objets.References.Annee.GetAnnees(2008, 2008)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Lordaren.Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

#End Region

    End Class

#End Region

End Namespace
#End Region
