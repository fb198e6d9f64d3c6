' Builds the set of rubriques shown on the cotisation update form by calling ProcessRubrique once
' per entry. Three fixed entries (billed third party, cancellation and editions) are processed
' first. Then at most one entry is chosen from the reference code of the counting mode passed in.
' Each call passes a code, a short label, a longer description, a list item type, a visibility
' value, two further flags and a panel type, and some calls pass a tenth flag. The Select Case
' therefore works as the table that maps a counting code to its display and panel. For four
' forfait codes the choice also depends on the selection mode of the cotisation type, which is
' read from the form's _Cotisation field.
#Region "Imports"

Imports ComponentFactory.Krypton.Toolkit
Imports Lordaren.Elevage.Core
Imports Lordaren.Elevage.Core.Actions
Imports Lordaren.Elevage.Core.Composants
Imports Lordaren.Krypton
Imports Lordaren.Core
Imports Lordaren.Belterex.Core
Imports Lordaren.Facturation.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers
Imports GallaTor.Objets.References
Imports GallaTor.Core.Managers
Imports GallaTor.Winforms.Krypton.Forms
Imports GMap.NET.WindowsForms
Imports GallaTor.Core
Imports Lordaren.Facturation.Core.Tables
Imports Lordaren.Elevage.Core.Objets.References
#End Region

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    ''' <summary>
    ''' Only ValRef is read from modeDecompte. bVisible is forwarded as the fifth argument of every
    ''' mode-dependent call. modeDecompte, _Cotisation and _Cotisation.TypeCotisation must all be
    ''' set before this runs, because each is dereferenced on every call, not only for the forfait
    ''' codes that use the selection mode.
    ''' </summary>
    Private Sub MajRubrique(ByVal modeDecompte As RefFacturationDivers, ByVal bVisible As Boolean)

        'Adresse / Annulation / Edition
        ProcessRubrique("X1", "Tiers facturé", "Coordonnées du tiers facturé", ListItemType.AdresseTiers, True, False, True, PanelType.AdresseTiers)
        ' Like X1, this passes a literal True where the mode entries pass bVisible, so the fixed
        ' entries do not depend on the caller's visibility flag and always take the same flags
        ' (True, False, True).
        ProcessRubrique("X2", "Annulation", "Annulation de cette cotisation", ListItemType.Annulation, True, False, True, PanelType.Annulation)
        ' The three fixed calls run ahead of the Select Case, so they are processed even when
        ' ValRef matches no case.
        ProcessRubrique("X3", "Editions", "Liste des éditions relatives à cette cotisation", ListItemType.Editions, True, False, True, PanelType.Editions)

        'Cotisation GDS/ASDA
        Dim ModeSelection As String = _Cotisation.TypeCotisation.CodeModeSelection

        'Selon le mode de décompte de la cotisation
        Select Case modeDecompte.ValRef

            'Cot. GDS (Bovins)
            Case "LB"
                ' LB, LBHC and LBCL differ only in code, labels and list item type. All three
                ' share the LivreBovins panel and the flags bVisible, True, False, so a new
                ' register variant needs its own ListItemType but can reuse the panel.
                ProcessRubrique("LB", "Cot. IPG", "Cotisation I.P.G à la date fin du livre des bovins", ListItemType.LB_NombreBovins, bVisible, True, False, PanelType.LivreBovins)
            Case "LBHC"
                ProcessRubrique("LBHC", "Cot. IPG (Hors CL)", "Cotisation I.P.G à la date fin du livre des bovins (Hors CL)", ListItemType.LB_NombreBovinsHCL, bVisible, True, False, PanelType.LivreBovins)
            Case "LBCL"
                ProcessRubrique("LBCL", "Cot. IPG (CL)", "Cotisation I.P.G à la date fin du livre des bovins (CL)", ListItemType.LB_NombreBovinsCL, bVisible, True, False, PanelType.LivreBovins)

            'Cot. GDS
            Case "LBAS"
                ' The GDS share codes split one cotisation into parts. LBAS and LBGD pass True as
                ' the seventh argument, while LBFD, LBCS and LBC2 pass False, so that flag is set
                ' per share and must be chosen when a share is added.
                ProcessRubrique("LBAS", "Cot. GDS (Part ASDA)", "Cotisation G.D.S à la date fin du livre des bovins (Part ASDA)", ListItemType.LB_NombreBovinsGdsPartAsda, bVisible, True, True, PanelType.LivreBovins)
            Case "LBGD"
                ProcessRubrique("LBGD", "Cot. GDS (Part GDS)", "Cotisation G.D.S à la date fin du livre des bovins (Part GDS)", ListItemType.LB_NombreBovinsGdsPartGds, bVisible, True, True, PanelType.LivreBovins)
            Case "LBFD"
                ProcessRubrique("LBFD", "Cot. GDS (Part FDSEA)", "Cotisation G.D.S à la date fin du livre des bovins (Part FDSEA)", ListItemType.LB_NombreBovinsGdsPartFdsea, bVisible, True, False, PanelType.LivreBovins)
            Case "LBCS"
                ProcessRubrique("LBCS", "Cot. GDS (Part Caisse Sol.)", "Cotisation G.D.S à la date fin du livre des bovins (Part Caisse Sol)", ListItemType.LB_NombreBovinsGdsPartCaisseSolidarite, bVisible, True, False, PanelType.LivreBovins)
            Case "LBC2"
                ProcessRubrique("LBC2", "Cot. GDS (Part Caisse Sol. 2)", "Cotisation G.D.S à la date fin du livre des bovins (Part Caisse Sol 2)", ListItemType.LB_NombreBovinsGdsPartCaisseSolidarite2, bVisible, True, False, PanelType.LivreBovins)

                'Forfaits Cot. GDS
            Case "FIAS"
                ' FIAS depends on the type's CodeModeSelection. For example, with "LB" it uses
                ' LB_ForPartAsda and the LivreBovins panel, and with "SQ" it uses SQ_ForPartAsda
                ' and the SuiviAPCA panel. Any other value matches neither branch, so only X1 to
                ' X3 are processed.
                If ModeSelection = "LB" Then
                    ProcessRubrique("FIAS", "Cot. Forfait. (Part ASDA)", "Cotisation forfaitaire à la date fin du livre des bovins (Part ASDA)", ListItemType.LB_ForPartAsda, bVisible, True, True, PanelType.LivreBovins)
                ElseIf ModeSelection = "SQ" Then
                    ProcessRubrique("FIAS", "Cot. Forfait. (Part ASDA)", "Cotisation forfaitaire avec moyenne Suivi APCA (Part ASDA)", ListItemType.SQ_ForPartAsda, bVisible, True, True, PanelType.SuiviAPCA)
                End If
            Case "FIGD"
                ' FIGD follows the same LB/SQ split as FIAS. The code stays FIGD in both branches,
                ' and only the description, list item type and panel change.
                If ModeSelection = "LB" Then
                    ProcessRubrique("FIGD", "Cot. Forfait. (Part GDS)", "Cotisation forfaitaire à la date fin du livre des bovins (Part GDS)", ListItemType.LB_ForPartGds, bVisible, True, True, PanelType.LivreBovins)
                ElseIf ModeSelection = "SQ" Then
                    ProcessRubrique("FIGD", "Cot. Forfait. (Part GDS)", "Cotisation forfaitaire avec moyenne Suivi APCA (Part GDS)", ListItemType.SQ_ForPartGds, bVisible, True, True, PanelType.SuiviAPCA)
                End If
            Case "FIFD"
                ' The FDSEA forfait passes False as the seventh argument in both branches, the
                ' same as the LBFD share above, whereas the ASDA and GDS forfaits pass True.
                If ModeSelection = "LB" Then
                    ProcessRubrique("FIFD", "Cot. Forfait. (Part FDSEA)", "Cotisation forfaitaire à la date fin du livre des bovins (Part FDSEA)", ListItemType.LB_ForPartFdsea, bVisible, True, False, PanelType.LivreBovins)
                ElseIf ModeSelection = "SQ" Then
                    ProcessRubrique("FIFD", "Cot. Forfait. (Part FDSEA)", "Cotisation forfaitaire avec moyenne Suivi APCA (Part FDSEA)", ListItemType.SQ_ForPartFdsea, bVisible, True, False, PanelType.SuiviAPCA)
                End If
            Case "FICS"
                ' FICS has no SQ branch, so it always uses the register list item and the
                ' LivreBovins panel, whatever CodeModeSelection holds.
                ProcessRubrique("FICS", "Cot. Forfait. (Part Caisse Sol.)", "Cotisation forfaitaire à la date fin du livre des bovins (Part Caisse Sol)", ListItemType.LB_ForPartCaisseSolidarite, bVisible, True, False, PanelType.LivreBovins)
            Case "FIED"
                ' FIED also ignores CodeModeSelection and always takes the LivreBovins panel. Like
                ' the ASDA and GDS forfaits, it passes True as the seventh argument.
                ProcessRubrique("FIED", "Cot. Forfait. (Part EDE)", "Cotisation forfaitaire à la date fin du livre des bovins (Part EDE)", ListItemType.LB_ForPartEde, bVisible, True, True, PanelType.LivreBovins)
            Case "FIIP"
                ' The IPG forfait has the same LB/SQ split as FIAS, with an empty result for any
                ' other selection mode.
                If ModeSelection = "LB" Then
                    ProcessRubrique("FIIP", "Cot. IPG Forfait.", "Cotisation IPG forfaitaire à la date fin du livre des bovins", ListItemType.LB_ForIpg, bVisible, True, True, PanelType.LivreBovins)
                ElseIf ModeSelection = "SQ" Then
                    ProcessRubrique("FIIP", "Cot. IPG Forfait.", "Cotisation IPG forfaitaire avec moyenne Suivi APCA", ListItemType.SQ_ForIpg, bVisible, True, True, PanelType.SuiviAPCA)
                End If

            Case "LBRE"
                ' This is the electronic notification rebate for the register mode. It uses the
                ' StatNotifs panel, which it shares with SQRE and SMVT further down.
                ProcessRubrique("LBRE", "Remise IPG (Notif. elect.)", "Remise cotisation pour notification électronique (à la date fin du livre des bovins)", ListItemType.LB_NombreBovinsRemiseNotifElec, bVisible, True, False, PanelType.StatNotifs)

            Case "REMI"
                ' The exceptional rebate passes the same text as short label and description, and
                ' it has its own Remise panel.
                ProcessRubrique("REMI", "Remise exceptionnelle", "Remise exceptionnelle", ListItemType.RemiseExceptionnelle, bVisible, True, False, PanelType.Remise)

            Case "REBO"
                ' The N98 refund has its own list item and panel type, which are separate from the
                ' BN98 billing case below.
                ProcessRubrique("REBO", "Remboursement N98", "Remboursement exceptionnel - Boucles N98", ListItemType.RemboursementStockN98, bVisible, True, False, PanelType.RemboursementStockN98)

                'CVO BBV
            Case "CVOB"
                ' Twelve calls pass a tenth argument True: CVOB, FIBF, CVOO, CIOR, CIOE, CVOC,
                ' CICR, CICE, FIRT, FIOF, CVOV and CIMF. They are all the C.I.E and C.V.O entries.
                ' Every other call omits that argument.
                ProcessRubrique("CVOB", "C.I.E Bovins", "C.I.E Bovins", ListItemType.CvoBovins, bVisible, True, True, PanelType.CvoBovins, True)

            Case "FIBF"
                ' FIBF, FIOF and CIMF all map to the CvoForfait_2015 list item and panel, so one
                ' panel serves the flat-rate C.I.E for several codes.
                ProcessRubrique("FIBF", "C.I.E Bovins - Forfait", "Forfait C.I.E Bovins", ListItemType.CvoForfait_2015, bVisible, True, True, PanelType.CvoForfait_2015, True)

            Case "FIOC"
                ' FIOC and FIOG further down share the ForfaitElevageOC panel but keep distinct
                ' list item types.
                ProcessRubrique("FIOC", "Forfait Elevage O/C", "Forfait élevage Ovins/Caprins", ListItemType.ForfaitElevageOC, bVisible, True, False, PanelType.ForfaitElevageOC)

                'CVO OVIN
            Case "CVOO"
                ' CVOO is the general ovine C.I.E entry. CIOR and CIOE below keep their own list
                ' item types but reuse the CvoOvins panel.
                ProcessRubrique("CVOO", "C.I.E Ovins", "C.I.E Ovins", ListItemType.CvoOvins, bVisible, True, True, PanelType.CvoOvins, True)

                'C.I.E Ovins Repros
            Case "CIOR"
                ' The reproducer and fattened variants differ from CVOO only in code, label and
                ' list item type. All three pass the same flags.
                ProcessRubrique("CIOR", "C.I.E Ovins Repro.", "C.I.E Ovins Repro.", ListItemType.CieOvinsReproducteurs, bVisible, True, True, PanelType.CvoOvins, True)

                'C.I.E Ovins Engr.
            Case "CIOE"
                ProcessRubrique("CIOE", "C.I.E Ovins Engr.", "C.I.E Ovins Engr.", ListItemType.CieOvinsEngraisses, bVisible, True, True, PanelType.CvoOvins, True)

                'CVO CAPRINS
            Case "CVOC"
                ' The caprine C.I.E entries mirror the ovine ones: CVOC, CICR and CICE all use the
                ' CvoCaprins panel.
                ProcessRubrique("CVOC", "C.I.E Caprins", "C.I.E Caprins", ListItemType.CvoCaprins, bVisible, True, True, PanelType.CvoCaprins, True)

                'C.I.E Caprins Repros
            Case "CICR"
                ProcessRubrique("CICR", "C.I.E Caprins Repro.", "C.I.E Caprins Repro.", ListItemType.CieCaprinsReproducteurs, bVisible, True, True, PanelType.CvoCaprins, True)

                'C.I.E Caprins Engr.
            Case "CICE"
                ProcessRubrique("CICE", "C.I.E Caprins Engr.", "C.I.E Caprins Engr.", ListItemType.CieCaprinsEngraisses, bVisible, True, True, PanelType.CvoCaprins, True)

                'CVO FORFAIT OC
            Case "FIRT"
                ' FIRT and FIOF share the short label "C.I.E Forfait" but use different list item
                ' and panel types (CvoForfaitOC versus CvoForfait_2015). Only the description
                ' tells them apart for the user.
                ProcessRubrique("FIRT", "C.I.E Forfait", "C.I.E Forfaitaire - Absence de recensement", ListItemType.CvoForfaitOC, bVisible, True, True, PanelType.CvoForfaitOC, True)

                'CVO FORFAIT OC
            Case "FIOF"
                ProcessRubrique("FIOF", "C.I.E Forfait", "C.I.E Forfaitaire", ListItemType.CvoForfait_2015, bVisible, True, True, PanelType.CvoForfait_2015, True)

                'Cot. Suivi A.P.C.A
            Case "SQ"
                ' The SQ codes are the APCA-average counterparts of the LB ones and use the
                ' SuiviAPCA panel. Unlike LBAS and LBGD, every SQ share passes False as the
                ' seventh argument.
                ProcessRubrique("SQ", "Cot. IPG", "Cotisation I.P.G avec moyenne Suivi APCA", ListItemType.SQ_NombreBovins, bVisible, True, False, PanelType.SuiviAPCA)

            Case "SQAS"
                ' SQAS through SQCD each map to their own SQ_NombreBovinsGds list item type. Only
                ' the code, the labels and that type vary from one case to the next.
                ProcessRubrique("SQAS", "Cot. GDS (Part ASDA)", "Cotisation G.D.S avec moyenne Suivi APCA (Part ASDA)", ListItemType.SQ_NombreBovinsGdsPartAsda, bVisible, True, False, PanelType.SuiviAPCA)
            Case "SQGD"
                ProcessRubrique("SQGD", "Cot. GDS (Part GDS)", "Cotisation G.D.S avec moyenne Suivi APCA (Part GDS)", ListItemType.SQ_NombreBovinsGdsPartGds, bVisible, True, False, PanelType.SuiviAPCA)
            Case "SQFD"
                ProcessRubrique("SQFD", "Cot. GDS (Part FDSEA)", "Cotisation G.D.S avec moyenne Suivi APCA (Part FDSEA)", ListItemType.SQ_NombreBovinsGdsPartFdsea, bVisible, True, False, PanelType.SuiviAPCA)
            Case "SQCS"
                ProcessRubrique("SQCS", "Cot. GDS (Part Caisse Sol.)", "Cotisation G.D.S avec moyenne Suivi APCA (Part Caisse de Solidarité)", ListItemType.SQ_NombreBovinsGdsPartCaisseSolidarite, bVisible, True, False, PanelType.SuiviAPCA)
            Case "SQC2"
                ProcessRubrique("SQC2", "Cot. GDS (Part Caisse Sol. 2)", "Cotisation G.D.S avec moyenne Suivi APCA (Part Caisse de Solidarité 2)", ListItemType.SQ_NombreBovinsGdsPartCaisseSolidarite2, bVisible, True, False, PanelType.SuiviAPCA)
            Case "SQGA"
                ProcessRubrique("SQGA", "Cot. GDS (GDS/ASDA/Recherche)", "Cotisation G.D.S avec moyenne Suivi APCA (GDS/ASDA/Recherche)", ListItemType.SQ_NombreBovinsGdsPartGdsAsdaRecherche, bVisible, True, False, PanelType.SuiviAPCA)
            Case "SQFM"
                ProcessRubrique("SQFM", "Cot. GDS (FMSE)", "Cotisation G.D.S avec moyenne Suivi APCA (FMSE)", ListItemType.SQ_NombreBovinsGdsPartFMSE, bVisible, True, False, PanelType.SuiviAPCA)
            Case "SQCD"
                ' The doubled quotes are the Visual Basic escape for a literal quote character
                ' inside the label and description strings.
                ProcessRubrique("SQCD", "Cot. GDS (Caisse ""Coup dur"")", "Cotisation G.D.S avec moyenne Suivi APCA (Caisse ""Coup dur"")", ListItemType.SQ_NombreBovinsGdsPartCaisseCoupDur, bVisible, True, False, PanelType.SuiviAPCA)

            Case "SQRE"
                ' SQRE is the SQ counterpart of LBRE and uses the same StatNotifs panel. Its
                ' description drops the register date reference.
                ProcessRubrique("SQRE", "Remise IPG (Notif. elect.)", "Remise cotisation pour notification électronique", ListItemType.SQ_NombreBovinsRemiseNotifElec, bVisible, True, False, PanelType.StatNotifs)

            Case "FIEL"
                ' The electronic notification forfait has its own list item and panel type,
                ' separate from the per-animal rebates.
                ProcessRubrique("FIEL", "Forfait Notif. Elect.", "Forfait Notification Electronique - Accès à la Base", ListItemType.ForfaitNotifElectronique, bVisible, True, False, PanelType.ForfaitNotifElectronique)

            Case "FICP"
                ' FICP and VXCP each have their own list item and panel types, and both pass the
                ' common flags bVisible, True, False.
                ProcessRubrique("FICP", "Cotisation CPB", "Cotisation Annuelle C.P.B", ListItemType.CotisationCPB, bVisible, True, False, PanelType.CotisationCPB)

            Case "VXCP"
                ProcessRubrique("VXCP", "Naissances CPB", "Veaux soumis à la CPB (Année N-1)", ListItemType.NaissancesCPB, bVisible, True, False, PanelType.NaissancesCPB)

            Case "DOOC"
                ProcessRubrique("DOOC", "Documents circulation", "Documents de circulation", ListItemType.DocCircOC, bVisible, True, False, PanelType.DocCirOC)

            Case "FIEB"
                ' FIEB and FIBG share the ForfaitElevageBovins panel but keep separate list item
                ' types, so only the labels and list item distinguish the GDS variant.
                ProcessRubrique("FIEB", "Forfait élevage Bovin", "Forfait élevage Bovin", ListItemType.ForfaitElevageBovin, bVisible, True, False, PanelType.ForfaitElevageBovins)

            Case "FIBG"
                ProcessRubrique("FIBG", "Forfait élevage - G.D.S", "Forfait élevage Bovin - G.D.S", ListItemType.ForfaitElevageBovinGDS, bVisible, True, False, PanelType.ForfaitElevageBovins)

            Case "FIVO"
                ' FIVO is the only poultry entry that passes True as the seventh argument. CVOV
                ' and CDVO pass False there.
                ProcessRubrique("FIVO", "Forfait élevage", "Forfait élevage - Frais de gestion A.T.M Avicole", ListItemType.ForfaitElevageVolaille, bVisible, True, True, PanelType.ForfaitElevageVolailles)
            Case "CVOV"
                ' CVOV is one of two mode entries that pass False as the sixth argument, the other
                ' being CIMF. Every remaining mode entry passes True.
                ProcessRubrique("CVOV", "C.V.O Volailles", "C.V.O Volailles", ListItemType.CvoVolaille, bVisible, False, False, PanelType.CvoVolailles, True)

            Case "CDVO"
                ' The poultry "coup dur" fund entry has its own panel, separate from the SQCD
                ' cattle fund entry above.
                ProcessRubrique("CDVO", "Volailles - Coup Dur", "Volailles - Caisse 'Coup dur'", ListItemType.VolailleCaisseCoupDur, bVisible, True, False, PanelType.CaisseCoupDurVolailles)

            Case "OCFM"
                ' OCFM and OCGD split the ovine/caprine census into FMSE and GDS shares and share
                ' the RecensementOC panel.
                ProcessRubrique("OCFM", "Ovi./Cap. - Part FMSE", "Ovins/Caprins - Part F.M.S.E", ListItemType.OC_PartFmse, bVisible, True, False, PanelType.RecensementOC)
            Case "OCGD"
                ProcessRubrique("OCGD", "Ovi./Cap. - Part GDS", "Ovins/Caprins - Part G.D.S", ListItemType.OC_PartGds, bVisible, True, False, PanelType.RecensementOC)

            Case "FIOG"
                ' FIOG reuses the ForfaitElevageOC panel of FIOC, but it has its own list item
                ' type for the GDS forfait.
                ProcessRubrique("FIOG", "Forfait Elevage", "Forfait élevage Ovins/Caprins - G.D.S", ListItemType.ForfaitElevageOcGds, bVisible, True, False, PanelType.ForfaitElevageOC)

            Case "SQAV"
                ' SQAV, SQAJ and SQAX extend the SQ ASDA share with variants whose flags and panel
                ' match SQAS.
                ProcessRubrique("SQAV", "Cot. GDS (Part ASDA Verte)", "Cotisation G.D.S avec moyenne Suivi APCA (Part ASDA Verte)", ListItemType.SQ_NombreBovinsGdsPartAsdaVerte, bVisible, True, False, PanelType.SuiviAPCA)

            Case "SQAJ"
                ProcessRubrique("SQAJ", "Cot. GDS (Part ASDA Jaune)", "Cotisation G.D.S avec moyenne Suivi APCA (Part ASDA Jaune)", ListItemType.SQ_NombreBovinsGdsPartAsdaJaune, bVisible, True, False, PanelType.SuiviAPCA)

            Case "SQAX"
                ProcessRubrique("SQAX", "Cot. GDS (Part ASDA Verte et Jaune)", "Cotisation G.D.S avec moyenne Suivi APCA (Part ASDA Verte et Jaune)", ListItemType.SQ_NombreBovinsGdsPartAsdaVerteJaune, bVisible, True, False, PanelType.SuiviAPCA)

            Case "SMVT"
                ' Movement billing reuses the StatNotifs panel of the notification rebates while
                ' keeping its own list item type.
                ProcessRubrique("SMVT", "Facturation mouvements", "Facturation des mouvements saisis à l'EDE", ListItemType.FactMouvements, bVisible, True, False, PanelType.StatNotifs)

            Case "BNAI"
                ' BNAI covers N98 and N10 tags in one list item, whereas BN98 and BN10 bill them
                ' separately. Only one Case runs per call, so a single call produces only one of
                ' these entries.
                ProcessRubrique("BNAI", "Facturation boucles nais.", "Facturation boucles (N98 + N10)", ListItemType.FactBouclesNaisBovin, bVisible, True, False, PanelType.FactBouclesNaisBovin)

            Case "BN98"
                ProcessRubrique("BN98", "Facturation boucles N98", "Facturation boucles N98", ListItemType.FactBouclesN98, bVisible, True, False, PanelType.FactBouclesN98)

            Case "BN10"
                ProcessRubrique("BN10", "Facturation boucles N10", "Facturation boucles N10", ListItemType.FactBouclesN10, bVisible, True, False, PanelType.FactBouclesN10)

            Case "N10H"
                ' The N10 HDX and FDX variants reuse the FactBouclesN10 panel with distinct list
                ' item types.
                ProcessRubrique("N10H", "Facturation boucles N10 HDX", "Facturation boucles N10 HDX", ListItemType.FactBouclesN10Hdx, bVisible, True, False, PanelType.FactBouclesN10)

            Case "N10F"
                ProcessRubrique("N10F", "Facturation boucles N10 FDX", "Facturation boucles N10 FDX", ListItemType.FactBouclesN10Fdx, bVisible, True, False, PanelType.FactBouclesN10)

            Case "BREB"
                ' BREB groups conventional and electronic R2 tags, while BR2C and BR2E have their
                ' own panels for each kind.
                ProcessRubrique("BREB", "Facturation boucles R2", "Facturation boucles R2 (Conv. + Elec.)", ListItemType.FactBouclesR2, bVisible, True, False, PanelType.FactBouclesR2)

            Case "BR2C"
                ProcessRubrique("BR2C", "Facturation boucles R2 Conv.", "Facturation boucles R2 conventionnelles", ListItemType.FactBouclesR2Conv, bVisible, True, False, PanelType.FactBouclesR2Conv)

            Case "BR2E"
                ProcessRubrique("BR2E", "Facturation boucles R2 Elec.", "Facturation boucles R2 électroniques", ListItemType.FactBouclesR2Elec, bVisible, True, False, PanelType.FactBouclesR2Elec)

            Case "R2EH"
                ' R2EH and R2EF reuse the FactBouclesR2Elec panel of BR2E and differ only in list
                ' item type and labels.
                ProcessRubrique("R2EH", "Facturation boucles R2 HDX", "Facturation boucles R2 HDX", ListItemType.FactBouclesR2Hdx, bVisible, True, False, PanelType.FactBouclesR2Elec)

            Case "R2EF"
                ProcessRubrique("R2EF", "Facturation boucles R2 FDX", "Facturation boucles R2 FDX", ListItemType.FactBouclesR2Fdx, bVisible, True, False, PanelType.FactBouclesR2Elec)

            Case "CIMF"
                ' This call passes False as the sixth argument and True as the seventh and tenth,
                ' and it shares the CvoForfait_2015 list item and panel with FIBF and FIOF. The
                ' Select Case has no Case Else, so any ValRef not listed adds nothing after X1 to
                ' X3.
                ProcessRubrique("FIRT", "C.I.E - Bilan et forfait", "C.I.E - Bilan toutes espèces et détermination si application du forfait ou pas.", ListItemType.CvoForfait_2015, bVisible, False, True, PanelType.CvoForfait_2015, True)
        End Select

    End Sub

End Class
End Namespace
