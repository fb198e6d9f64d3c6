' Provides the display labels for the contract types of the enum `TypageConseilCL`, plus two
' shared conversions between codes and enum values. The parameterless constructor fills in the
' full catalogue with readable labels. The constructor that takes an `Annee` fills in only the
' types offered in that year. `GetTypeContratCL` turns a raw membership code into an enum value.
' `GiveTypeAdhesionSimplifiee` can then fold that value into its base type, so a typical path is
' code, then detailed type, then simplified type, then label lookup.
Imports System

Namespace Belterex.DictionarySpecialized
    ''' <summary>
    ''' A dictionary keyed by `TypageConseilCL`. Because `Add` throws `ArgumentException` on a
    ''' duplicate key, each constructor must add each enum value at most once.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class TypeConseilCLDictionary
        Inherits Generic.Dictionary(Of TypageConseilCL, String)

        ''' <summary>
        ''' Constructeur par défaut
        ''' </summary>
        Public Sub New()
            ' `NonDefini` maps to "?" so that an unresolved code still has a label to show.
            Add(TypageConseilCL.NonDefini, "?")
            ' Labels in the full catalogue put the point count in parentheses after the type name,
            ' unlike the upper-case, count-first labels of the year constructor.
            Add(TypageConseilCL.Aucun11, "Aucun (11 p)")
            Add(TypageConseilCL.Elite11, "Elite (11 p)")
            Add(TypageConseilCL.ElitePlus11, "Elite+ (11 p)")
            Add(TypageConseilCL.Pro11, "Pro (11 p)")
            Add(TypageConseilCL.Simp11, "Simp (11 p)")
            Add(TypageConseilCL.Aucun5, "Aucun (5 p)")
            Add(TypageConseilCL.Pro5, "Pro (5 p)")
            Add(TypageConseilCL.Simp5, "Simp (5 p)")

            ' The 9-point variants come in a separate block but follow the same label pattern as
            ' the 11- and 5-point ones.
            Add(TypageConseilCL.Pro9, "Pro (9 p)")
            Add(TypageConseilCL.Simp9, "Simp (9 p)")
            Add(TypageConseilCL.Elite9, "Elite (9 p)")
            Add(TypageConseilCL.ElitePlus9, "Elite+ (9 p)")
            Add(TypageConseilCL.Aucun9, "Aucun (9 p)")

            ' The Mini point variants exist only in this catalogue; the year constructor never
            ' adds `Mini5`, `Mini9` or `Mini11`.
            Add(TypageConseilCL.Mini5, "Mini (5 p)")
            Add(TypageConseilCL.Mini9, "Mini (9 p)")
            Add(TypageConseilCL.Mini11, "Mini (11 p)")

            ' The bare types without a point count are what `GiveTypeAdhesionSimplifiee` returns.
            ' Listing them here means every simplified result has a label.
            Add(TypageConseilCL.Elite, "Elite")
            Add(TypageConseilCL.Pro, "Pro")
            Add(TypageConseilCL.Mini, "Mini")
            Add(TypageConseilCL.Aucun, "Aucun")
            Add(TypageConseilCL.Simp, "Simplifié")
            ' TypageConseilCL.NO
            Add(TypageConseilCL.NO, "Non officiel")
            ' TypageConseilCL.Forfait15H
            Add(TypageConseilCL.Forfait15H, "Forf. 15 H")
            ' TypageConseilCL.Forfait20H
            Add(TypageConseilCL.Forfait20H, "Forf. 20 H")
            ' TypageConseilCL.Forfait25H
            Add(TypageConseilCL.Forfait25H, "Forf. 25 H")
            ' TypageConseilCL.Forfait30H
            Add(TypageConseilCL.Forfait30H, "Forf. 30 H")
            ' TypageConseilCL.Forfait35H
            Add(TypageConseilCL.Forfait35H, "Forf. 35 H")
            ' TypageConseilCL.Forfait40H
            Add(TypageConseilCL.Forfait40H, "Forf. 40 H")
        End Sub

        ''' <summary>
        ''' Classe qui rempli le dictionnaire suivant une année
        ''' </summary>
        ''' <param name="an">Année de la session en cours</param>
        Public Sub New(ByVal an As GallaTor.Objets.References.Annee)
            ' Added before the year test, so every instance holds at least `NonDefini`, even for a
            ' missing or early year.
            Add(TypageConseilCL.NonDefini, "?")
            ' A null year, or one at or below 2010, skips the `Select` entirely and leaves
            ' `NonDefini` as the only entry.
            If Not an Is Nothing AndAlso Not (an <= 2010) Then
                Select Case an
                    ' 2011 and 2012 give 13 point-based types plus `NonDefini`, 14 entries in all.
                    Case 2011, 2012
                        Add(TypageConseilCL.Aucun11, "11 AUCUN")
                        Add(TypageConseilCL.Elite11, "11 ELITE")
                        Add(TypageConseilCL.ElitePlus11, "11 ELITE +")
                        Add(TypageConseilCL.Pro11, "11 PRO")
                        Add(TypageConseilCL.Simp11, "11 SIMP")
                        Add(TypageConseilCL.Aucun5, "5 AUCUN")
                        Add(TypageConseilCL.Pro5, "5 PRO")
                        Add(TypageConseilCL.Simp5, "5 SIMP")
                        Add(TypageConseilCL.Aucun9, "9 AUCUN")
                        Add(TypageConseilCL.Elite9, "9 ELITE")
                        Add(TypageConseilCL.ElitePlus9, "9 ELITE +")
                        Add(TypageConseilCL.Pro9, "9 PRO")
                        Add(TypageConseilCL.Simp9, "9 SIMP")
                    ' 2013 is the 2011 list without the two Elite+ variants, so it has 12 entries.
                    Case 2013
                        Add(TypageConseilCL.Aucun11, "11 AUCUN")
                        Add(TypageConseilCL.Elite11, "11 ELITE")
                        Add(TypageConseilCL.Pro11, "11 PRO")
                        Add(TypageConseilCL.Simp11, "11 SIMP")
                        Add(TypageConseilCL.Aucun5, "5 AUCUN")
                        Add(TypageConseilCL.Pro5, "5 PRO")
                        Add(TypageConseilCL.Simp5, "5 SIMP")
                        Add(TypageConseilCL.Aucun9, "9 AUCUN")
                        Add(TypageConseilCL.Elite9, "9 ELITE")
                        Add(TypageConseilCL.Pro9, "9 PRO")
                        Add(TypageConseilCL.Simp9, "9 SIMP")
                    ' From 2014 the point counts disappear, and only the four bare types are
                    ' offered.
                    Case 2014, 2015
                        Add(TypageConseilCL.Aucun, "AUCUN")
                        Add(TypageConseilCL.Mini, "MINI")
                        Add(TypageConseilCL.Pro, "PRO")
                        Add(TypageConseilCL.Elite, "ELITE")
                    ' 2016 repeats the 2014 list and adds `NO`, giving 6 entries.
                    Case 2016
                        Add(TypageConseilCL.Aucun, "AUCUN")
                        Add(TypageConseilCL.Mini, "MINI")
                        Add(TypageConseilCL.Pro, "PRO")
                        Add(TypageConseilCL.Elite, "ELITE")
                        Add(TypageConseilCL.NO, "NON OFFICIEL")
                    ' 2017 switches to hour packages from 15 to 35 H. `Aucun` stays, so the total
                    ' is 7 entries with `NonDefini`.
                    Case 2017
                        Add(TypageConseilCL.Aucun, "AUCUN")
                        ' TypageConseilCL.Forfait15H
                        Add(TypageConseilCL.Forfait15H, "Forf. 15 H")
                        ' TypageConseilCL.Forfait20H
                        Add(TypageConseilCL.Forfait20H, "Forf. 20 H")
                        ' TypageConseilCL.Forfait25H
                        Add(TypageConseilCL.Forfait25H, "Forf. 25 H")
                        ' TypageConseilCL.Forfait30H
                        Add(TypageConseilCL.Forfait30H, "Forf. 30 H")
                        ' TypageConseilCL.Forfait35H
                        Add(TypageConseilCL.Forfait35H, "Forf. 35 H")
                    ' An open-ended branch: every year from 2018 on, for example 2030, yields
                    ' `NonDefini`, `Aucun` and the six packages up to 40 H, 8 entries in all.
                    Case Is >= 2018
                        Add(TypageConseilCL.Aucun, "AUCUN")
                        ' TypageConseilCL.Forfait15H
                        Add(TypageConseilCL.Forfait15H, "Forf. 15 H")
                        ' TypageConseilCL.Forfait20H
                        Add(TypageConseilCL.Forfait20H, "Forf. 20 H")
                        ' TypageConseilCL.Forfait25H
                        Add(TypageConseilCL.Forfait25H, "Forf. 25 H")
                        ' TypageConseilCL.Forfait30H
                        Add(TypageConseilCL.Forfait30H, "Forf. 30 H")
                        ' TypageConseilCL.Forfait35H
                        Add(TypageConseilCL.Forfait35H, "Forf. 35 H")
                        ' TypageConseilCL.Forfait40H
                        Add(TypageConseilCL.Forfait40H, "Forf. 40 H")
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Used by deserialization. The base dictionary rebuilds its entries from `info`, so
        ''' neither constructor's filling logic runs again.
        ''' </summary>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' Appel au constructeur de la classe mère
            MyBase.New(info, context)
        End Sub

#Region " Implémentation des méthodes d'ISerializable "
        ''' <summary>
        ''' Méthode de sérialisation de cet objet
        ''' </summary>
        ''' <param name="info">Info pour sérialiser l'objet</param>
        ''' <param name="context">Contexte de streaming</param>

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' On appelle d'abord la méthode de la classe mère
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Méthodes liées à la récupération d'informations dans le dictionnaire"

        ''' <summary>
        ''' Récupération du type de contrat
        ''' </summary>
        ''' <returns>TypageConseilCL</returns>
        Public Shared Function GetTypeContratCL(ByVal sCodTypAdh As String) As TypageConseilCL
            ' A null or empty code gives `NonDefini` instead of an exception.
            If String.IsNullOrEmpty(sCodTypAdh) Then
                Return TypageConseilCL.NonDefini
            Else
                ' The code is trimmed but compared case-sensitively. For example, " 11E+ " gives
                ' `ElitePlus11`, while "11e" gives `NonDefini`. A string of spaces trims to empty
                ' and lands in `Case Else`.
                Select Case sCodTypAdh.Trim()
                    Case "11A"
                        Return TypageConseilCL.Aucun11
                    Case "11E"
                        Return TypageConseilCL.Elite11
                    ' Matched as an exact string, so "11E +" with a space does not match.
                    Case "11E+"
                        Return TypageConseilCL.ElitePlus11
                    Case "11M"
                        Return TypageConseilCL.Mini11
                    Case "11P"
                        Return TypageConseilCL.Pro11
                    Case "11S"
                        Return TypageConseilCL.Simp11
                    Case "5A"
                        Return TypageConseilCL.Aucun5
                    Case "5M"
                        Return TypageConseilCL.Mini5
                    Case "5P"
                        Return TypageConseilCL.Pro5
                    Case "5S"
                        Return TypageConseilCL.Simp5
                    Case "9A"
                        Return TypageConseilCL.Aucun9
                    Case "9E"
                        Return TypageConseilCL.Elite9
                    Case "9M"
                        Return TypageConseilCL.Mini9
                    Case "9P"
                        Return TypageConseilCL.Pro9
                    Case "9S"
                        Return TypageConseilCL.Simp9
                    ' The single-letter codes give bare types. No code here produces `Simp` or
                    ' `ElitePlus9`, so "S" returns `NonDefini`.
                    Case "A"
                        Return TypageConseilCL.Aucun
                    Case "E"
                        Return TypageConseilCL.Elite
                    Case "M"
                        Return TypageConseilCL.Mini
                    Case "NO"
                        Return TypageConseilCL.NO
                    Case "P"
                        Return TypageConseilCL.Pro
                    ' The package types are identified by their hour count alone, for example "25"
                    ' gives `Forfait25H`.
                    Case "15"
                        Return TypageConseilCL.Forfait15H
                    Case "20"
                        Return TypageConseilCL.Forfait20H
                    Case "25"
                        Return TypageConseilCL.Forfait25H
                    Case "30"
                        Return TypageConseilCL.Forfait30H
                    Case "35"
                        Return TypageConseilCL.Forfait35H
                    Case "40"
                        Return TypageConseilCL.Forfait40H
                    ' Any unlisted code, such as "99", is reported as `NonDefini`.
                    Case Else
                        Return TypageConseilCL.NonDefini
                End Select
            End If
        End Function

        ''' <summary>
        ''' Récupération du type de contrat (dans sa version simplifiée)
        ''' </summary>
        ''' <returns>TypageConseilCL</returns>
        Public Shared Function GiveTypeAdhesionSimplifiee(ByVal typAdh As TypageConseilCL) As TypageConseilCL
            ' Collapses each point variant onto its bare type, so that callers can group contracts
            ' regardless of point count. For example, `GetTypeContratCL("9E")` gives `Elite9`,
            ' which becomes `Elite` here.
            Select Case typAdh
                Case TypageConseilCL.NonDefini
                    Return TypageConseilCL.NonDefini
                Case TypageConseilCL.Aucun11, TypageConseilCL.Aucun5, TypageConseilCL.Aucun9, TypageConseilCL.Aucun
                    Return TypageConseilCL.Aucun
                Case TypageConseilCL.Simp11, TypageConseilCL.Simp5, TypageConseilCL.Simp9, TypageConseilCL.Simp
                    Return TypageConseilCL.Simp
                Case TypageConseilCL.Pro11, TypageConseilCL.Pro5, TypageConseilCL.Pro9, TypageConseilCL.Pro
                    Return TypageConseilCL.Pro
                Case TypageConseilCL.Mini5, TypageConseilCL.Mini9, TypageConseilCL.Mini11, TypageConseilCL.Mini
                    Return TypageConseilCL.Mini
                ' Elite+ has no bare type of its own, so both Elite+ variants fold into `Elite`.
                Case TypageConseilCL.Elite11, TypageConseilCL.ElitePlus11, TypageConseilCL.Elite9, TypageConseilCL.ElitePlus9, TypageConseilCL.Elite
                    Return TypageConseilCL.Elite
                Case TypageConseilCL.NO
                    Return TypageConseilCL.NO
                ' `NO` and the hour packages have no variants, so each maps to itself.
                Case TypageConseilCL.Forfait15H
                    Return TypageConseilCL.Forfait15H
                Case TypageConseilCL.Forfait20H
                    Return TypageConseilCL.Forfait20H
                Case TypageConseilCL.Forfait25H
                    Return TypageConseilCL.Forfait25H
                Case TypageConseilCL.Forfait30H
                    Return TypageConseilCL.Forfait30H
                Case TypageConseilCL.Forfait35H
                    Return TypageConseilCL.Forfait35H
                Case TypageConseilCL.Forfait40H
                    Return TypageConseilCL.Forfait40H
                ' Reached by any integer cast to the enum that is not listed above, which then
                ' yields `NonDefini`.
                Case Else
                    Return TypageConseilCL.NonDefini
            End Select
        End Function

#End Region

    End Class
End Namespace
