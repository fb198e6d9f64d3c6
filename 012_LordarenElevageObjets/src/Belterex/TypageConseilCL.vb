Namespace Belterex
   Public Enum TypageConseilCL
      NonDefini
      Aucun11
      Elite11
      ElitePlus11
      Pro11
      Simp11
      Aucun5
      Pro5
      Simp5
      Pro9
      Simp9
      Elite9
      ElitePlus9
      Aucun9
      Mini5
      Mini9
      Mini11

      ' Type de décret
      Elite
      ''' <summary>
      ''' These members continue the implicit numbering: Elite is 17 and Simp is 21.
      ''' </summary>
      Pro
      Mini
      Aucun
      Simp

      NO

      ''' <summary>
      ''' Forfait15H is 23 and Forfait40H is 28. Inserting above shifts them.
      ''' </summary>
      Forfait15H
      Forfait20H
      Forfait25H
      Forfait30H
      Forfait35H
      Forfait40H

      ''' <summary>
      ''' Types without advice to bill (advice count 0) that the milk-recording extractions of
      ''' FenbeLor and Quarelia test: advice not renewed, individual membership, technical support,
      ''' data handed over to the database, no advice (with or without sampling follow-up), advice
      ''' at the DATT without OIT.
      ''' </summary>
      AbsenceReconduction
      AdhIndiv
      Appui
      RemiseDonneesBdd
      AbsenceConseil
      AbsenceConseilSuiviPrelStockage
      ConseilAuDattSansOIT

      ''' <summary>
      ''' Three-year advice formulas that GaldeNia's milk recording bills without advice (count 0).
      ''' </summary>
      Formule3Ans3A2010
      Formule3Ans3A2014
      Formule3Ans2018
   End Enum
End Namespace
