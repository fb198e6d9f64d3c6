' Builds the Word letter that calls for the sheep and goat contribution of one Cotisation, for the
' years 2009 to 2012, and compiles only when ENABLE_OLD_FACTURATION is 1. The year and model
' number given to the constructor drive three choices together: the Description text, the template
' file picked in OnLoadingDocuments, and which Write20xx method OnDocumentBeginWriteData calls to
' fill the template's form fields. For 2009 and 2010 the model number also filters tiers, so that
' a run with Modele1 and a run with Modele2 print for separate sets of tiers and cancel the rest.
' For 2011 and 2012 the model number is ignored and every entity is written. All three members use
' the same year checks, so adding a year means extending all three together.
#If ENABLE_OLD_FACTURATION = 1 Then
#Region "Imports"

Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions

Imports Lordaren.Core
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets

#End Region

Namespace Editions.Documents.Quarelia

   ''' <summary>
   ''' Friend and NotInheritable, typed on Cotisation, so the DataEntity of each write event is the
   ''' contribution whose letter is filled.
   ''' </summary>
   Friend NotInheritable Class Doc_Lettre_Cotis_OvineCaprine_Quarelia
      Inherits LordarenWordDocument(Of Cotisation)

#Region "Attributes"
      ''' <summary>
      ''' Campaign year. The main constructor guarantees it is never Nothing. It is compared
      ''' directly with integers such as 2009, and its Notation4Chiffres is the year shown in
      ''' Description.
      ''' </summary>
      Private ReadOnly _Annee As GallaTor.Objets.References.Annee
      ''' <summary>
      ''' Chooses between the two letter variants for 2009 and 2010. It is stored without
      ''' validation, and Description, OnLoadingDocuments and the 2011 and 2012 writers all ignore
      ''' it.
      ''' </summary>
      Private ReadOnly _NumModele As NumeroModeleDocument
#End Region

#Region "Constructors"

      ''' <summary>
      ''' Passes 0 as the model number. For 2011 and 2012 that is enough. For 2009 and 2010, every
      ''' choice in this class tests for Modele1 or Modele2, so the result depends on which of
      ''' those, if any, the value 0 equals.
      ''' </summary>
      Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As GallaTor.Objets.References.Annee)
         Me.New(nombreExemplaires, annee, 0)
      End Sub

      ''' <summary>
      ''' Main constructor: the copy count goes to the base class, and the year is required because
      ''' every override branches on it.
      ''' </summary>
      Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As GallaTor.Objets.References.Annee, ByVal numModele As NumeroModeleDocument)
         'Appel au constructeur de la classe de base
         MyBase.New(nombreExemplaires)

         If annee Is Nothing Then
            Throw New ArgumentNullException(NameOf(annee))
         End If

         Me._Annee = annee
         Me._NumModele = numModele
      End Sub

#End Region

#Region "Properties"
      ''' <summary>
      ''' Text is built from the year and the model. For 2009 the prefix 67 or 68 marks the model.
      ''' For 2010, Modele2 adds the automatic debit mention. 2011 and 2012 share one text. Example:
      ''' year 2010 with Modele2 gives the longer variant with the four-digit year. Any other year,
      ''' or a 2009 or 2010 year with a model other than the two tested, reaches the fixed error
      ''' text at the end.
      ''' </summary>
      Public Overrides ReadOnly Property Description As String
         Get
            If Me._Annee = 2009 Then
               If Me._NumModele = NumeroModeleDocument.Modele1 Then
                  Return "67 - Lettre - Appel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)
               ElseIf Me._NumModele = NumeroModeleDocument.Modele2 Then
                  Return "68 - Lettre - Appel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)
               End If

            ElseIf Me._Annee = 2010 Then
               If Me._NumModele = NumeroModeleDocument.Modele1 Then
                  Return "Lettre - Appel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)
               ElseIf Me._NumModele = NumeroModeleDocument.Modele2 Then
                  Return "Lettre - Appel Cotisation Ovine/Caprine - Année {0} (avec possiblité de prél. auto.)".ToFormatInvariant(Me._Annee.Notation4Chiffres)
               End If

            ElseIf Me._Annee = 2011 Or Me._Annee = 2012 Then

               'Pas de distinction Facture/Prélèvement possible lors de la compta en 2011
               'Traitement identique à celui de 2010
               'Ajout d'un traitement pour 2012
               Return "Lettre - Appel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)
            End If

            Return "!! ERROR !!"
         End Get
      End Property

#End Region

#Region "Overridden Methods"
      ''' <summary>
      ''' Picks the Word template under ModeleDirectory\Cotisation\&lt;year&gt;, by year and, for
      ''' 2009 and 2010, by model. Each matched branch returns as soon as it sets ModeleFileName. A
      ''' year outside 2009 to 2012, or a 2009 or 2010 model other than the two tested, leaves
      ''' ModeleFileName as the base handler left it.
      ''' </summary>
      Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
         ' The base handler runs before the null check, so it receives e even when e is Nothing.
         MyBase.OnLoadingDocuments(e)

         If e Is Nothing Then
            Throw New ArgumentNullException(NameOf(e))
         End If

         If Me._Annee = 2009 Then
            If Me._NumModele = NumeroModeleDocument.Modele1 Then
               e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2009\COTIS_DALROLOR_67_Courrier 2009 Ovins Caprins.doc"
               Return
            ElseIf Me._NumModele = NumeroModeleDocument.Modele2 Then
               e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2009\COTIS_DALROLOR_68_Courrier 2009 Ovins Caprins.doc"
               Return
            End If

         ElseIf Me._Annee = 2010 Then
            If Me._NumModele = NumeroModeleDocument.Modele1 Then
               e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2010\COTIS_DALROLOR_Courrier 2010 Ovins Caprins.doc"
               Return
            ElseIf Me._NumModele = NumeroModeleDocument.Modele2 Then
               e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2010\COTIS_DALROLOR_Courrier 2010 Ovins Caprins avec prelevement.doc"
               Return
            End If

         ElseIf Me._Annee = 2011 Then
            ' 2011 and 2012 have one template each, whatever the model number.
            e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2011\COTIS_DALROLOR_Courrier 2011 Ovins Caprins.doc"
            Return

         ElseIf Me._Annee = 2012 Then
            e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2012\COTIS_DALROLOR_Courrier 2012 Ovins Caprins.doc"
            Return
         End If
      End Sub

      ''' <summary>
      ''' Dispatches the write for one Cotisation to the writer for the configured year, then marks
      ''' the event handled. A writer may set Cancel to skip a tiers, and Handled is still set after
      ''' it returns. For a year outside 2009 to 2012 nothing is written, and this method changes
      ''' neither Cancel nor Handled.
      ''' </summary>
      Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         MyBase.OnDocumentBeginWriteData(e)

         If e Is Nothing Then
            Throw New ArgumentNullException(NameOf(e))
         End If

         If e.ModeEdition = ModeEditionDocument.EditionLettreDuJour Then
            ' Pour que l'impression da la lettre d'annulation ne soit pas effectuée en mode EditionLettreDuJour
            ' (Cas de la création de RevDTI avec un transfert de factures annulées)
            e.Cancel = True
            e.Handled = True
            Return
         End If

         ' Years are tested in the same order as in Description and OnLoadingDocuments, and each
         ' branch returns after setting Handled.
         If Me._Annee = 2009 Then
            Me.Write2009(e)
            e.Handled = True
            Return

         ElseIf Me._Annee = 2010 Then
            Me.Write2010(e)
            e.Handled = True
            Return

         ElseIf Me._Annee = 2011 Then
            ' Write2011 and Write2012 are Shared because they use no instance state, so the model
            ' number plays no part in them.
            Doc_Lettre_Cotis_OvineCaprine_Quarelia.Write2011(e)
            e.Handled = True
            Return

         ElseIf Me._Annee = 2012 Then
            Doc_Lettre_Cotis_OvineCaprine_Quarelia.Write2012(e)
            e.Handled = True
            Return
         End If
      End Sub

      ''' <summary>
      ''' Fills the 2009 letter and acts as the filter between the two 2009 templates. Tiers of the
      ''' DalteRio département get only the Modele1 letter, and all other tiers get only the Modele2
      ''' letter. Any other pairing sets Cancel and writes nothing. Example: a tiers outside
      ''' DalteRio processed with Modele1 is cancelled, and the same tiers processed with Modele2 is
      ''' written.
      ''' </summary>
      Private Sub Write2009(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         'Exclusion de certains tiers dont la saisie n'est pas gérée pour 2009
         Dim objCotis = e.DataEntity
         Dim objFacture = objCotis.Facture
         ' Uses the tiers' mailing address when it has one. Otherwise the tiers itself is cast to
         ' IAdresse, and DirectCast throws InvalidCastException if the tiers does not implement
         ' that interface.
         Dim adresseCourrier = If(objCotis.Tiers.AdresseCourrier, DirectCast(objCotis.Tiers, GallaTor.Objets.Core.IAdresse))
         ' The printed herd number comes from the invoice's tiers, while the address comes from
         ' the contribution's own tiers.
         Dim numeroTiers = objFacture.Tiers.FormattedNumeroTiers

         ' ToDepartement is applied to the contribution's NumeroTiers. With Modele1 and Modele2,
         ' each tiers satisfies exactly one side of the OrElse, so it is written under one model
         ' and cancelled under the other.
         If (objCotis.NumeroTiers.ToDepartement() = GallaTor.Objets.References.Departement.DalteRio AndAlso Me._NumModele = NumeroModeleDocument.Modele1) OrElse (objCotis.NumeroTiers.ToDepartement() <> GallaTor.Objets.References.Departement.DalteRio AndAlso Me._NumModele = NumeroModeleDocument.Modele2) Then

            With e.Document
               ' For a Duplicata the edition date is taken from the edition history record. Every other
               ' mode prints today's date.
               If e.ModeEdition = ModeEditionDocument.Duplicata Then
                  .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
               Else
                  .FormFieldSetValue("DtEdition", DateTime.Now.ToShortDateString())
               End If
               .FormFieldSetValue("Cheptel", numeroTiers)

               .FormFieldSetValue("NomEleveur", adresseCourrier.Destinataire1)

               ' The street part of the address is converted to printable text before being set,
               ' and the postal code and commune go into a separate field.
               Dim obString = adresseCourrier.AdresseSeuleFormatted.ToPrintString
               .FormFieldSetValue("Adresse", obString)
               .FormFieldSetValue("CPVille", adresseCourrier.CodePostalCommune)
               ' The payment deadline comes from the invoice and uses the current culture's short
               ' date format, like the edition date.
               .FormFieldSetValue("DtLimite", objFacture.DateLimitePaiement.ToShortDateString())
            End With

         Else
            e.Cancel = True

         End If
      End Sub

      ''' <summary>
      ''' Fills the 2010 letter. The model number splits tiers by TotalReproducteurs: Modele1 takes
      ''' at most 100, and Modele2 takes more than 100. Example: a tiers with 100 breeding animals
      ''' prints with Modele1 and is cancelled under Modele2, and one with 101 goes the other way.
      ''' Rejected tiers jump to the exclusion label.
      ''' </summary>
      Private Sub Write2010(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         'Exclusion des tiers à zero reproducteurs et engraissés
         Dim objCotis = e.DataEntity
         Dim objFacture = objCotis.Facture
         Dim adresseCourrier = If(objCotis.Tiers.AdresseCourrier, DirectCast(objCotis.Tiers, GallaTor.Objets.Core.IAdresse))
         Dim numeroTiers = objFacture.Tiers.FormattedNumeroTiers

         If Me._NumModele = NumeroModeleDocument.Modele1 AndAlso objCotis.TotalReproducteurs > 100 Then
            GoTo exclusion
         ElseIf Me._NumModele = NumeroModeleDocument.Modele2 AndAlso objCotis.TotalReproducteurs <= 100 Then
            GoTo exclusion
         End If

         With e.Document
            ' InfoEnvoi combines two flags: at least 20 breeding goats adds "Bc Cap.", and Modele2
            ' adds "Prel.". Example: 25 goats under Modele1 gives "Bc Cap.", 12 goats under
            ' Modele2 gives "Prel.", and 12 goats under Modele1 leaves the field empty. And does
            ' not short-circuit, so both comparisons are evaluated every time.
            If objCotis.TotalCaprinsReproducteurs >= 20 And Me._NumModele = NumeroModeleDocument.Modele2 Then
               .FormFieldSetValue("InfoEnvoi", "Bc Cap. - Prel.")
            ElseIf objCotis.TotalCaprinsReproducteurs >= 20 And Me._NumModele <> NumeroModeleDocument.Modele2 Then
               .FormFieldSetValue("InfoEnvoi", "Bc Cap.")
            ElseIf objCotis.TotalCaprinsReproducteurs < 20 And Me._NumModele = NumeroModeleDocument.Modele2 Then
               .FormFieldSetValue("InfoEnvoi", "Prel.")
            Else
               .FormFieldSetValue("InfoEnvoi", String.Empty)
            End If

            ' Same date rule as 2009: a Duplicata reprints the date from the edition history, and
            ' every other mode prints today's date.
            If e.ModeEdition = ModeEditionDocument.Duplicata Then
               .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
            Else
               .FormFieldSetValue("DtEdition", DateTime.Now.ToShortDateString())
            End If
            .FormFieldSetValue("Cheptel", numeroTiers)

            .FormFieldSetValue("NomEleveur", adresseCourrier.Destinataire1)

            .FormFieldSetValue("Adresse", adresseCourrier.AdresseSeuleFormatted.ToPrintString)
            .FormFieldSetValue("CPVille", adresseCourrier.CodePostalCommune)

            ' The payment sentence depends on TypeFacture. "F" quotes the invoice's payment
            ' deadline, and "P" quotes the settlement date of the billing request for the direct
            ' debit. Any other value writes an empty string.
            Dim str1 As String = String.Empty
            If objCotis.TypeFacture = "F" Then
               str1 = "comme en 2009, l’appel de cotisation ovine/caprine pour l’année 2010" _
                      & " à régler avant le {0}".ToFormatInvariant(objFacture.DateLimitePaiement.ToShortDateString())
            ElseIf objCotis.TypeFacture = "P" Then
               str1 = "l'avis de prélèvement de votre cotisation ovine/caprine 2010, dont la somme sera prélevée" _
                      & " sur votre compte le {0}".ToFormatInvariant(objFacture.DemandeFacturation.DateReglement.ToShortDateString())
            End If
            .FormFieldSetValue("LibelleAppelCotis", str1)

            ' A second block repeats the herd number, breeder name and town under separate field
            ' names, next to the count of circulation documents.
            .FormFieldSetValue("NbDocCirc", objCotis.NombreDocumentCirculationOC.ToNumberString())
            .FormFieldSetValue("Cheptel2", numeroTiers)

            .FormFieldSetValue("NomEleveur2", adresseCourrier.Destinataire1)
            .FormFieldSetValue("CPVille2", adresseCourrier.CodePostalCommune)

            ' InfoDernierRec explains the basis of the charge. With AvecForfaitCie it states the
            ' flat rate, with or without a census year. Otherwise it cites the census year and
            ' introduces the UBE table. That last branch reads
            ' AnneeRecensementOC.Notation4Chiffres directly, so it expects a census year whenever
            ' AvecForfaitCie is False.
            Dim obString As String
            If objCotis.AvecForfaitCie Then
               If objCotis.AnneeRecensementOC Is Nothing Then
                  obString = "A ce jour, aucun recensement ne nous a été transmis" & _
                        " pour votre cheptel. Votre C.V.O Equarissage est par" & _
                        " conséquent basée sur un forfait de 3,00 € HT."
               Else
                  obString = "A ce jour, le dernier recensement que vous nous avez transmis" & _
                        " correspond à l'année {0}.".ToFormat(objCotis.AnneeRecensementOC.Notation4Chiffres) & _
                        " Cependant, ce recensement ne comportant ni reproducteurs," & _
                        " ni animaux engraissés, vous êtes redevable d'un forfait de 3,00" & _
                        " € HT."
               End If
            Else
               obString = "A ce jour, le dernier recensement que vous nous avez transmis" & _
                        " correspond à l'année {0}.".ToFormat(objCotis.AnneeRecensementOC.Notation4Chiffres) & _
                        " Le calcul du nombre d'UBE à partir de ce recensement est" & _
                        " détaillé ci-dessous."
            End If
            .FormFieldSetValue("InfoDernierRec", obString)

            ' Animal counts are printed without decimals and UBE values with two. The seven ovine
            ' fields come first, then the same seven fields for caprines.
            .FormFieldSetValue("REOVLA", objCotis.OvinsLaitReproducteurs.ToNumberString(0))
            .FormFieldSetValue("REOVVI", objCotis.OvinsViandeReproducteurs.ToNumberString(0))
            .FormFieldSetValue("ENGOVI", objCotis.OvinsEngraissesAnneePassee.ToNumberString(0))
            .FormFieldSetValue("REOV", objCotis.TotalOvinsReproducteurs.ToNumberString(0))
            .FormFieldSetValue("UbeRepOv", objCotis.UbeOvinsReproducteurs.ToNumberString(2))
            .FormFieldSetValue("UbeEngOv", objCotis.UbeOvinsEngraissement.ToNumberString(2))
            .FormFieldSetValue("UbeOvi", objCotis.UbeTotalOvins.ToNumberString(2))

            .FormFieldSetValue("RECALA", objCotis.CaprinsLaitReproducteurs.ToNumberString(0))
            .FormFieldSetValue("RECAVI", objCotis.CaprinsViandeReproducteurs.ToNumberString(0))
            .FormFieldSetValue("ENGCAP", objCotis.CaprinsEngraissesAnneePassee.ToNumberString(0))
            .FormFieldSetValue("RECA", objCotis.TotalCaprinsReproducteurs.ToNumberString(0))
            .FormFieldSetValue("UbeRepCa", objCotis.UbeCaprinsReproducteurs.ToNumberString(2))
            .FormFieldSetValue("UbeEngCa", objCotis.UbeCaprinsEngraissement.ToNumberString(2))
            .FormFieldSetValue("UbeCap", objCotis.UbeTotalCaprins.ToNumberString(2))

         End With
         ' Leaves before the label so that a letter that was written is not also cancelled.
         Exit Sub

' Reached only through the two GoTo statements of the model filter. It sets Cancel without filling
' any field.
exclusion:
         e.Cancel = True
      End Sub

      ''' <summary>
      ''' Fills the 2011 letter with the same fields and rules as Write2010, without the model
      ''' filter and without the InfoEnvoi field. Every tiers is written, and Cancel is never set
      ''' here. Only the years quoted in LibelleAppelCotis differ.
      ''' </summary>
      Private Shared Sub Write2011(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         'Ajout du traitement de la compta 2011
         'Pas de distinction Facture/Prélèvement possible lors de la compta en 2011

         Dim objCotis = e.DataEntity
         Dim objFacture = objCotis.Facture
         Dim adresseCourrier = If(objCotis.Tiers.AdresseCourrier, DirectCast(objCotis.Tiers, GallaTor.Objets.Core.IAdresse))
         Dim numeroTiers = objFacture.Tiers.FormattedNumeroTiers

         With e.Document
            If e.ModeEdition = ModeEditionDocument.Duplicata Then
               .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
            Else
               .FormFieldSetValue("DtEdition", DateTime.Now.ToShortDateString())
            End If
            .FormFieldSetValue("Cheptel", numeroTiers)

            .FormFieldSetValue("NomEleveur", adresseCourrier.Destinataire1)

            .FormFieldSetValue("Adresse", adresseCourrier.AdresseSeuleFormatted.ToPrintString)
            .FormFieldSetValue("CPVille", adresseCourrier.CodePostalCommune)

            Dim str1 As String = String.Empty
            ' The TypeFacture test is still made here: "F" selects the payment deadline, "P"
            ' selects the debit date, and other values leave the sentence empty.
            If objCotis.TypeFacture = "F" Then
               str1 = "comme en 2010, l’appel de cotisation ovine/caprine pour l’année 2011" _
                      & " à régler avant le {0}".ToFormatInvariant(objFacture.DateLimitePaiement.ToShortDateString())
            ElseIf objCotis.TypeFacture = "P" Then
               str1 = "l'avis de prélèvement de votre cotisation ovine/caprine 2011, dont la somme sera prélevée" _
                      & " sur votre compte le {0}".ToFormatInvariant(objFacture.DemandeFacturation.DateReglement.ToShortDateString())
            End If
            .FormFieldSetValue("LibelleAppelCotis", str1)

            .FormFieldSetValue("NbDocCirc", objCotis.NombreDocumentCirculationOC.ToNumberString())
            .FormFieldSetValue("Cheptel2", numeroTiers)

            .FormFieldSetValue("NomEleveur2", adresseCourrier.Destinataire1)
            .FormFieldSetValue("CPVille2", adresseCourrier.CodePostalCommune)

            Dim obString As String
            If objCotis.AvecForfaitCie Then
               If objCotis.AnneeRecensementOC Is Nothing Then
                  obString = "A ce jour, aucun recensement ne nous a été transmis" & _
                        " pour votre cheptel. Votre C.V.O Equarissage est par" & _
                        " conséquent basée sur un forfait de 3,00 € HT."
               Else
                  obString = "A ce jour, le dernier recensement que vous nous avez transmis" & _
                        " correspond à l'année {0}.".ToFormat(objCotis.AnneeRecensementOC.Notation4Chiffres) & _
                        " Cependant, ce recensement ne comportant ni reproducteurs," & _
                        " ni animaux engraissés, vous êtes redevable d'un forfait de 3,00" & _
                        " € HT."
               End If
            Else
               ' Same precondition as 2010: when AvecForfaitCie is False, a census year must be
               ' set.
               obString = "A ce jour, le dernier recensement que vous nous avez transmis" & _
                        " correspond à l'année {0}.".ToFormat(objCotis.AnneeRecensementOC.Notation4Chiffres) & _
                        " Le calcul du nombre d'UBE à partir de ce recensement est" & _
                        " détaillé ci-dessous."
            End If
            .FormFieldSetValue("InfoDernierRec", obString)

            .FormFieldSetValue("REOVLA", objCotis.OvinsLaitReproducteurs.ToNumberString(0))
            .FormFieldSetValue("REOVVI", objCotis.OvinsViandeReproducteurs.ToNumberString(0))
            .FormFieldSetValue("ENGOVI", objCotis.OvinsEngraissesAnneePassee.ToNumberString(0))
            .FormFieldSetValue("REOV", objCotis.TotalOvinsReproducteurs.ToNumberString(0))
            .FormFieldSetValue("UbeRepOv", objCotis.UbeOvinsReproducteurs.ToNumberString(2))
            .FormFieldSetValue("UbeEngOv", objCotis.UbeOvinsEngraissement.ToNumberString(2))
            .FormFieldSetValue("UbeOvi", objCotis.UbeTotalOvins.ToNumberString(2))

            .FormFieldSetValue("RECALA", objCotis.CaprinsLaitReproducteurs.ToNumberString(0))
            .FormFieldSetValue("RECAVI", objCotis.CaprinsViandeReproducteurs.ToNumberString(0))
            .FormFieldSetValue("ENGCAP", objCotis.CaprinsEngraissesAnneePassee.ToNumberString(0))
            .FormFieldSetValue("RECA", objCotis.TotalCaprinsReproducteurs.ToNumberString(0))
            .FormFieldSetValue("UbeRepCa", objCotis.UbeCaprinsReproducteurs.ToNumberString(2))
            .FormFieldSetValue("UbeEngCa", objCotis.UbeCaprinsEngraissement.ToNumberString(2))
            .FormFieldSetValue("UbeCap", objCotis.UbeTotalCaprins.ToNumberString(2))

         End With
      End Sub

      ''' <summary>
      ''' Fills the 2012 letter. It matches Write2011 except for the years quoted in
      ''' LibelleAppelCotis, so any change to the shared field layout must be made in Write2010,
      ''' Write2011 and Write2012 alike.
      ''' </summary>
      Private Shared Sub Write2012(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         'Ajout du traitement de la compta 2012
         'Pas de distinction Facture/Prélèvement possible lors de la compta en 2012

         Dim objCotis = e.DataEntity
         Dim objFacture = objCotis.Facture
         Dim adresseCourrier = If(objCotis.Tiers.AdresseCourrier, DirectCast(objCotis.Tiers, GallaTor.Objets.Core.IAdresse))
         Dim numeroTiers = objFacture.Tiers.FormattedNumeroTiers

         With e.Document
            If e.ModeEdition = ModeEditionDocument.Duplicata Then
               .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
            Else
               .FormFieldSetValue("DtEdition", DateTime.Now.ToShortDateString())
            End If
            .FormFieldSetValue("Cheptel", numeroTiers)

            .FormFieldSetValue("NomEleveur", adresseCourrier.Destinataire1)

            .FormFieldSetValue("Adresse", adresseCourrier.AdresseSeuleFormatted.ToPrintString)
            .FormFieldSetValue("CPVille", adresseCourrier.CodePostalCommune)

            Dim str1 As String = String.Empty
            If objCotis.TypeFacture = "F" Then
               str1 = "comme en 2011, l’appel de cotisation ovine/caprine pour l’année 2012" _
                      & " à régler avant le {0}".ToFormatInvariant(objFacture.DateLimitePaiement.ToShortDateString())
            ElseIf objCotis.TypeFacture = "P" Then
               str1 = "l'avis de prélèvement de votre cotisation ovine/caprine 2012, dont la somme sera prélevée" _
                      & " sur votre compte le {0}".ToFormatInvariant(objFacture.DemandeFacturation.DateReglement.ToShortDateString())
            End If
            .FormFieldSetValue("LibelleAppelCotis", str1)

            .FormFieldSetValue("NbDocCirc", objCotis.NombreDocumentCirculationOC.ToNumberString())
            .FormFieldSetValue("Cheptel2", numeroTiers)

            .FormFieldSetValue("NomEleveur2", adresseCourrier.Destinataire1)
            .FormFieldSetValue("CPVille2", adresseCourrier.CodePostalCommune)

            Dim obString As String
            If objCotis.AvecForfaitCie Then
               If objCotis.AnneeRecensementOC Is Nothing Then
                  obString = "A ce jour, aucun recensement ne nous a été transmis" & _
                        " pour votre cheptel. Votre C.V.O Equarissage est par" & _
                        " conséquent basée sur un forfait de 3,00 € HT."
               Else
                  obString = "A ce jour, le dernier recensement que vous nous avez transmis" & _
                        " correspond à l'année {0}.".ToFormat(objCotis.AnneeRecensementOC.Notation4Chiffres) & _
                        " Cependant, ce recensement ne comportant ni reproducteurs," & _
                        " ni animaux engraissés, vous êtes redevable d'un forfait de 3,00" & _
                        " € HT."
               End If
            Else
               obString = "A ce jour, le dernier recensement que vous nous avez transmis" & _
                        " correspond à l'année {0}.".ToFormat(objCotis.AnneeRecensementOC.Notation4Chiffres) & _
                        " Le calcul du nombre d'UBE à partir de ce recensement est" & _
                        " détaillé ci-dessous."
            End If
            .FormFieldSetValue("InfoDernierRec", obString)

            ' Same two-table layout as the earlier years: counts without decimals and UBE values
            ' with two decimals.
            .FormFieldSetValue("REOVLA", objCotis.OvinsLaitReproducteurs.ToNumberString(0))
            .FormFieldSetValue("REOVVI", objCotis.OvinsViandeReproducteurs.ToNumberString(0))
            .FormFieldSetValue("ENGOVI", objCotis.OvinsEngraissesAnneePassee.ToNumberString(0))
            .FormFieldSetValue("REOV", objCotis.TotalOvinsReproducteurs.ToNumberString(0))
            .FormFieldSetValue("UbeRepOv", objCotis.UbeOvinsReproducteurs.ToNumberString(2))
            .FormFieldSetValue("UbeEngOv", objCotis.UbeOvinsEngraissement.ToNumberString(2))
            .FormFieldSetValue("UbeOvi", objCotis.UbeTotalOvins.ToNumberString(2))

            .FormFieldSetValue("RECALA", objCotis.CaprinsLaitReproducteurs.ToNumberString(0))
            .FormFieldSetValue("RECAVI", objCotis.CaprinsViandeReproducteurs.ToNumberString(0))
            .FormFieldSetValue("ENGCAP", objCotis.CaprinsEngraissesAnneePassee.ToNumberString(0))
            .FormFieldSetValue("RECA", objCotis.TotalCaprinsReproducteurs.ToNumberString(0))
            .FormFieldSetValue("UbeRepCa", objCotis.UbeCaprinsReproducteurs.ToNumberString(2))
            .FormFieldSetValue("UbeEngCa", objCotis.UbeCaprinsEngraissement.ToNumberString(2))
            .FormFieldSetValue("UbeCap", objCotis.UbeTotalCaprins.ToNumberString(2))

         End With
      End Sub

      ''' <summary>
      ''' Calls the base reset first, then marks the event handled. There is no year-specific reset.
      ''' </summary>
      Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         MyBase.OnDocumentResetWrittenData(e)
         e.Handled = True
      End Sub

#End Region

   End Class

End Namespace
#End If
