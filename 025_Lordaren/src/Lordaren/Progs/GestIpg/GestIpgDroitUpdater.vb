Imports Lordaren.Progs.Objets.Security

Namespace Lordaren.Progs.GestIpg
    ''' <summary>
    ''' Rights updater for GESTIPG. It holds the list of rights codes that can be granted to a
    ''' GESTIPG profile.
    ''' </summary>
    Public NotInheritable Class GestIpgDroitUpdater : Inherits BaseTypeDroitUpdater

        ''' <summary>
        ''' Set once by the constructor and read each time Application is queried. The constructor
        ''' rejects Nothing, so every instance holds a user.
        ''' </summary>
        Private ReadOnly _User As LordarenUser

#Region " Constructeurs "

        ''' <summary>
        ''' The updater keeps only the user, not the user's current application. Application reads
        ''' CurrentApplication on each call, so the answer follows the user's switches between
        ''' applications.
        ''' </summary>
        Public Sub New(ByVal user As LordarenUser)

            ' Rejecting Nothing here means no updater exists without a user to test in
            ' Application.
            If user Is Nothing Then Throw New ArgumentNullException("user")
            Me._User = user

        End Sub

#End Region

        ' Liste des types de droits
        Public Const Editions As String = "EDITIONS"
        ''' <summary>
        ''' Each constant's value is the code handed to AddDroit in PopulateData. Other code can
        ''' name a right through the constant instead of retyping the string, so changing a value
        ''' changes the code the right is registered under.
        ''' </summary>
        Public Const FactuBase As String = "FACTU_BASE"
        Public Const PrelAuto As String = "PREL_AUTO"
        Public Const CdeBase As String = "CDE_BASE"

        ''' <summary>
        ''' A right added later, kept apart from the base billing rights.
        ''' </summary>
        Public Const FactuExtractions As String = "FACTU_EXTRACT"

        ''' <summary>
        ''' The COTIS family covers the base right, generation, collections and two
        ''' organisation-specific rights. The five are registered together in PopulateData, in this
        ''' order.
        ''' </summary>
        Public Const Cotis As String = "COTIS"
        Public Const CotisGenerer As String = "COTIS_GENERER"
        Public Const CotisEncaiss As String = "COTIS_ENCAISS"
        Public Const CotisCara As String = "COTIS_CARA"
        Public Const CotisGds As String = "COTIS_GDS"

        ''' <summary>
        ''' Both codes serve only the CARA accounting link, as their labels say.
        ''' </summary>
        Public Const FactuServiceCompta As String = "FACTU_SERVICE_COMPTA"
        Public Const FactuSpecCompta As String = "FACTU_SPEC_COMPTA"

        Public Const FactuEdition As String = "FACTU_EDITION"

        ''' <summary>
        ''' The three parameter rights share the FACTU_PARAM_ prefix. Their labels all start with
        ''' "Facturation - Paramètres", so they sit side by side.
        ''' </summary>
        Public Const FactuParamTarif As String = "FACTU_PARAM_TARIF"
        Public Const FactuParamOffreService As String = "FACTU_PARAM_OFFRE_SERVICE"
        Public Const FactuParamPrestations As String = "FACTU_PARAM_PRESTATIONS"

        Public Const FactuMaintenance As String = "FACTU_MAINTENANCE"

        Public Const GestChept As String = "GEST_CHEPT"

        ''' <summary>
        ''' Access to modules in test has its own code, so it can be granted or withheld apart from
        ''' base CPL access.
        ''' </summary>
        Public Const CplBase As String = "CPL_BASE"
        Public Const CplTest As String = "CPL_TEST"

        Public Const EdeBase As String = "EDE_BASE"

        Public Const Concours As String = "CONCOURS"

        Public Const Stats As String = "STATS"

#Region " Implémentation des propriétés "

        ''' <summary>
        ''' This updater answers only while the user's current application is GESTIPG. Otherwise it
        ''' returns Nothing.
        ''' </summary>
        Public Overrides ReadOnly Property Application() As LordarenApplication
            Get
                ' Without these checks, reading CodeApplication on a missing current application
                ' would throw a NullReferenceException instead of returning Nothing.
                If Me._User Is Nothing OrElse Me._User.CurrentApplication Is Nothing Then
                    Return Nothing
                End If
                ' The match is on the application's code, not on the object. For example, a
                ' current application coded "GESTIPG" is returned as is. A user working in any
                ' other application gets Nothing through Case Else.
                Select Case Me._User.CurrentApplication.CodeApplication
                    Case "GESTIPG"
                        Return Me._User.CurrentApplication
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Each constant is registered with its display label. A new constant needs its own
        ''' AddDroit line here, or it is never offered.
        ''' </summary>
        Protected Overrides Sub PopulateData()
            ' Each call pairs a constant declared above with its French label. There are
            ' twenty-three calls, matching the twenty-three constants one for one.
            Me.AddDroit(GestIpgDroitUpdater.Editions, "Editions (Hors facturation)")
            Me.AddDroit(GestIpgDroitUpdater.FactuBase, "Facturation - Utilisation de base")
            Me.AddDroit(GestIpgDroitUpdater.PrelAuto, "Facturation - Gestion des prélèvements automatiques")
            Me.AddDroit(GestIpgDroitUpdater.CdeBase, "Commandes - Utilisation de base")

            ' FACTU_EXTRACT is registered after the order rights rather than beside FACTU_BASE,
            ' mirroring where its constant is declared.
            Me.AddDroit(GestIpgDroitUpdater.FactuExtractions, "Facturation - Extractions")

            Me.AddDroit(GestIpgDroitUpdater.Cotis, "Cotisation - Utilisation de base")
            Me.AddDroit(GestIpgDroitUpdater.CotisGenerer, "Cotisation - Génération des cotisations et mise en facturation")
            Me.AddDroit(GestIpgDroitUpdater.CotisEncaiss, "Cotisation - Encaissements")
            Me.AddDroit(GestIpgDroitUpdater.CotisCara, "Cotisation - Spécifique CARA")
            Me.AddDroit(GestIpgDroitUpdater.CotisGds, "Cotisation - Spécifique GDS")

            Me.AddDroit(GestIpgDroitUpdater.FactuServiceCompta, "Facturation - Liaison Service/Compta CARA")
            Me.AddDroit(GestIpgDroitUpdater.FactuSpecCompta, "Facturation - Spécifique Compta CARA")

            Me.AddDroit(GestIpgDroitUpdater.FactuEdition, "Facturation - Gestion des éditons")

            Me.AddDroit(GestIpgDroitUpdater.FactuParamTarif, "Facturation - Paramètres - Tarifs")
            Me.AddDroit(GestIpgDroitUpdater.FactuParamOffreService, "Facturation - Paramètres - Offres de service")
            Me.AddDroit(GestIpgDroitUpdater.FactuParamPrestations, "Facturation - Paramètres - Prestations")

            Me.AddDroit(GestIpgDroitUpdater.FactuMaintenance, "Facturation - Maintenance")

            Me.AddDroit(GestIpgDroitUpdater.GestChept, "Gestion des Cheptels")

            ' CPL_BASE and CPL_TEST give two separate access levels for the same area, each with
            ' its own label.
            Me.AddDroit(GestIpgDroitUpdater.CplBase, "Contrôle Perf. Lait - Accès de base")
            Me.AddDroit(GestIpgDroitUpdater.CplTest, "Contrôle Perf. Lait - Accès aux modules en test")

            Me.AddDroit(GestIpgDroitUpdater.EdeBase, "Activités EDE - Accès de base")

            Me.AddDroit(GestIpgDroitUpdater.Concours, "Gestion des concours")

            ' STATS closes the list of registrations, so it is the last right added.
            Me.AddDroit(GestIpgDroitUpdater.Stats, "Statistiques")
        End Sub
    End Class
End Namespace
