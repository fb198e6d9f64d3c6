' Holds a serializable dictionary from TypageProtocolePeseeCL values to display labels, plus two
' shared helpers that classify those values. The parameterless constructor registers a label for
' every protocol value at once. The Annee constructor registers only the subset and label
' spellings chosen for one year, always starting with NonDefini. GetTypeContratCL turns three
' trimmed text codes and a Boolean flag into one protocol value through nested Select Case blocks,
' and EstProtocoleRobot tells whether a value belongs to the R-coded group. Both helpers are
' Shared and read no dictionary state, so they work without building an instance.
Option Strict On
Option Explicit On
Option Compare Binary
Imports System.Runtime.Serialization
Imports System.Security
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.References
#Region " => Imports "

#End Region
Namespace Belterex.DictionarySpecialized
#Region " >Definitions[TypeProtocolePeseeCLDictionary]"
    ''' <summary>
    ''' Serializable alone does not make a Dictionary subclass round-trip, because Dictionary
    ''' implements ISerializable; the private deserialization constructor and the GetObjectData
    ''' override below complete that contract.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class TypeProtocolePeseeCLDictionary
        Inherits Dictionary(Of TypageProtocolePeseeCL, String)
#Region "Constructeurs"
        ''' <remarks>    
        ''' <revision date="02/12/2016">
        '''     <l>Ajout A11mono et AZ11Lact.</l>
        ''' </revision> 
        ''' </remarks>
        Public Sub New()
            ' The base Dictionary is built with the default comparer for the enum key type, so
            ' keys compare by their underlying enum value.
            MyBase.New()
            ' NonDefini is registered with "?", so the fallback value that GetTypeContratCL
            ' returns for unrecognised codes still has a label to show.
            Me.Add(TypageProtocolePeseeCL.NonDefini, "?")
            ' Dictionary.Add throws ArgumentException on a repeated key, so each protocol value
            ' may appear only once in this list; adding a new value here means one new line, never
            ' a second entry for an existing key.
            Me.Add(TypageProtocolePeseeCL.A11, "A11 (11 p)")
            ' Each 12-pass variant reuses its 11 label stem, so A12 displays as "A11 (12 p)" and
            ' AR12 as "AR11 (12 p)"; the enum key, not the label text, tells them apart.
            Me.Add(TypageProtocolePeseeCL.A12, "A11 (12 p)")
            Me.Add(TypageProtocolePeseeCL.A6TruTest, "A6 TruTest (6 p)")
            Me.Add(TypageProtocolePeseeCL.A9, "A9 (9 p)")
            Me.Add(TypageProtocolePeseeCL.AR6, "AR6 (6 p)")
            Me.Add(TypageProtocolePeseeCL.AR8, "AR8 (8 p)")
            Me.Add(TypageProtocolePeseeCL.AR11, "AR11 (11 p)")
            Me.Add(TypageProtocolePeseeCL.AR12, "AR11 (12 p)")
            Me.Add(TypageProtocolePeseeCL.AT11, "AT11 (11 p)")
            Me.Add(TypageProtocolePeseeCL.AT12, "AT11 (12 p)")
            Me.Add(TypageProtocolePeseeCL.BR11, "BR11 (11 p)")
            Me.Add(TypageProtocolePeseeCL.BR12, "BR11 (12 p)")
            Me.Add(TypageProtocolePeseeCL.B11, "B11 (11 p)")
            Me.Add(TypageProtocolePeseeCL.B12, "B11 (12 p)")
            ' Lact. and Compt. pairs, such as CZ11Lacto and CZ11Compteur, are the two results
            ' GetTypeContratCL chooses between with bCodeClef for the same letters and frequency.
            Me.Add(TypageProtocolePeseeCL.CZ11Lacto, "CZ11 Lact. (11 p)")
            Me.Add(TypageProtocolePeseeCL.CZ12Lacto, "CZ11 Lact.(12 p)")
            Me.Add(TypageProtocolePeseeCL.CZ11Compteur, "CZ11 Compt.(11 p)")
            Me.Add(TypageProtocolePeseeCL.CZ12Compteur, "CZ11 Compt.(12 p)")
            Me.Add(TypageProtocolePeseeCL.AR9, "AR9 (9 p)")
            Me.Add(TypageProtocolePeseeCL.AZ11Lacto, "AZ11 Lact.(11 p)")
            Me.Add(TypageProtocolePeseeCL.AZ12Lacto, "AZ11 Lact.(12 p)")
            Me.Add(TypageProtocolePeseeCL.BZ11Lacto, "BZ11 Lact.(11 p)")
            Me.Add(TypageProtocolePeseeCL.BR9, "BR9 (9 p)")
            Me.Add(TypageProtocolePeseeCL.BZ9Lacto, "BZ9 Lact.(9 p)")
            Me.Add(TypageProtocolePeseeCL.AZ9, "AZ9 (9 p)")
            Me.Add(TypageProtocolePeseeCL.AT5, "AT5 (5 p)")
            Me.Add(TypageProtocolePeseeCL.BR8, "BR8 (8 p)")
            Me.Add(TypageProtocolePeseeCL.BR6, "BR6 (6 p)")
            Me.Add(TypageProtocolePeseeCL.BR5, "BR5 (5 p)")
            Me.Add(TypageProtocolePeseeCL.CZ6, "CZ6 (6 p)")
            Me.Add(TypageProtocolePeseeCL.CZ8, "CZ8 (8 p)")
            Me.Add(TypageProtocolePeseeCL.CZ9Lacto, "CZ9 Lact.(9 p)")
            Me.Add(TypageProtocolePeseeCL.CZ9Compteur, "CZ9 Compt.(9 p)")
            Me.Add(TypageProtocolePeseeCL.BZ11Compteur, "BZ11 Compt.(11 p)")
            Me.Add(TypageProtocolePeseeCL.BZ9Compteur, "BZ9 Compt.(9 p)")
            Me.Add(TypageProtocolePeseeCL.A11Compteur, "A11 Compt.(11 p)")
            Me.Add(TypageProtocolePeseeCL.AT6, "AT6 (6 p)")
            Me.Add(TypageProtocolePeseeCL.AT9, "AT9 (9 p)")
            Me.Add(TypageProtocolePeseeCL.B6, "B6 (6 p)")
            Me.Add(TypageProtocolePeseeCL.B8, "B8 (8 p)")
            Me.Add(TypageProtocolePeseeCL.BZ6, "BZ6 (6 p)")
            ' After this line the dictionary holds 43 entries, one for each protocol value named
            ' anywhere in this file, including A11Monotraite, which GetTypeContratCL never
            ' returns.
            Me.Add(TypageProtocolePeseeCL.A11Monotraite, "A11 Monotraite (11 p)")
        End Sub

        ''' <summary>
        ''' Builds a year-specific dictionary: only the protocols listed for that year become keys,
        ''' and years up to 2015 use different label spellings such as "A4 (11 p)" and "A5".
        ''' Indexing a key that the chosen year left out raises KeyNotFoundException, so callers
        ''' holding an arbitrary protocol value should use TryGetValue or ContainsKey.
        ''' </summary>
        Public Sub New( _
         ByVal an As Annee)

            MyBase.New()

            ' NonDefini is added before the year test, so a Nothing year, a year of 2008 or
            ' earlier, or a year after 2018 (no Case matches and there is no Case Else) all give a
            ' one-entry dictionary.
            Me.Add(TypageProtocolePeseeCL.NonDefini, "?")
            ' AndAlso short-circuits, so the Annee comparison operator is never applied to
            ' Nothing.
            If an IsNot Nothing AndAlso Not (an <= 2008) Then
                Select Case an
                    Case 2009
                        ' 2009 is the only year branch that registers the 12-pass variants (A12,
                        ' AR12, AT12, BR12, B12, CZ12Lacto, CZ12Compteur); from 2010 onward those
                        ' keys are absent.
                        Me.Add(TypageProtocolePeseeCL.A11, "A4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.A12, "A4 (12 p)")
                        ' In the 2009 to 2015 branches A9 is labelled "A5" with no pass-count
                        ' suffix.
                        Me.Add(TypageProtocolePeseeCL.A9, "A5")
                        Me.Add(TypageProtocolePeseeCL.AR11, "AR4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AR12, "AR4 (12 p)")
                        Me.Add(TypageProtocolePeseeCL.AT11, "AT4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AT12, "AT4 (12 p)")
                        Me.Add(TypageProtocolePeseeCL.BR11, "BR4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR12, "BR4 (12 p)")
                        Me.Add(TypageProtocolePeseeCL.B11, "B4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.B12, "B4 (12 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Lacto, "CZ4 Lact. (11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ12Lacto, "CZ4 Lact.(12 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Compteur, "CZ4 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ12Compteur, "CZ4 Compt.(12 p)")
                    ' 2010 and 2011 share one list: the 2009 list without its 12-pass entries,
                    ' plus AR9 labelled "AR5 (9 p)". That makes 10 entries with NonDefini, and no
                    ' other year branch registers AR9.
                    Case 2010, 2011
                        Me.Add(TypageProtocolePeseeCL.A11, "A4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.A9, "A5")
                        Me.Add(TypageProtocolePeseeCL.AR11, "AR4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AT11, "AT4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR11, "BR4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.B11, "B4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Lacto, "CZ4 Lact. (11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Compteur, "CZ4 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.AR9, "AR5 (9 p)")
                    ' 2012 is the 2010 list without AR9, giving 9 entries in total.
                    Case 2012
                        Me.Add(TypageProtocolePeseeCL.A11, "A4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.A9, "A5")
                        Me.Add(TypageProtocolePeseeCL.AR11, "AR4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AT11, "AT4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR11, "BR4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.B11, "B4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Lacto, "CZ4 Lact. (11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Compteur, "CZ4 Compt.(11 p)")
                    ' 2013 extends the 2012 list with AZ11Lacto, BZ11Lacto and BR9, for 12
                    ' entries; BZ11Lacto keeps a "BZ11" label while its neighbours still use the
                    ' 4-style names.
                    Case 2013
                        Me.Add(TypageProtocolePeseeCL.A11, "A4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.A9, "A5")
                        Me.Add(TypageProtocolePeseeCL.AR11, "AR4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AT11, "AT4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR11, "BR4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.B11, "B4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Lacto, "CZ4 Lact. (11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Compteur, "CZ4 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.AZ11Lacto, "AZ4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ11Lacto, "BZ11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR9, "BR9 (9 p)")
                    ' 2014 and 2015 add BZ9Lacto to the 2013 list, for 13 entries.
                    Case 2014, 2015
                        Me.Add(TypageProtocolePeseeCL.A11, "A4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.A9, "A5")
                        Me.Add(TypageProtocolePeseeCL.AR11, "AR4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AT11, "AT4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR11, "BR4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.B11, "B4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Lacto, "CZ4 Lact. (11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Compteur, "CZ4 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.AZ11Lacto, "AZ4 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ11Lacto, "BZ11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR9, "BR9 (9 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ9Lacto, "BZ9 (9 p)")
                    ' From 2016 the labels switch to the spellings of the parameterless
                    ' constructor, although AZ11Lacto here reads "AZ11 (11 p)" rather than "AZ11
                    ' Lact.(11 p)". The 2016 list has 19 protocols plus NonDefini.
                    Case 2016
                        Me.Add(TypageProtocolePeseeCL.A11, "A11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.A11Compteur, "A11 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.A6TruTest, "A6 TruTest (6 p)")
                        Me.Add(TypageProtocolePeseeCL.A9, "A9 (9 p)")
                        Me.Add(TypageProtocolePeseeCL.AR11, "AR11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AT11, "AT11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AZ11Lacto, "AZ11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AZ9, "AZ9 (9 p)")
                        Me.Add(TypageProtocolePeseeCL.B11, "B11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR11, "BR11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR8, "BR8 (8 p)")
                        Me.Add(TypageProtocolePeseeCL.BR6, "BR6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ11Compteur, "BZ11 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ11Lacto, "BZ11 Lact.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ9Lacto, "BZ9 Lact.(9 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ6, "CZ6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ8, "CZ8 (8 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Compteur, "CZ11 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Lacto, "CZ11 Lact. (11 p)")
                    ' 2017 keeps every 2016 entry and appends AR6, AR8, AT6, AT9, B6, B8 and BZ6,
                    ' for 26 protocols plus NonDefini.
                    Case 2017
                        Me.Add(TypageProtocolePeseeCL.A11, "A11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.A11Compteur, "A11 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.A6TruTest, "A6 TruTest (6 p)")
                        Me.Add(TypageProtocolePeseeCL.A9, "A9 (9 p)")
                        Me.Add(TypageProtocolePeseeCL.AR6, "AR6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.AR8, "AR8 (8 p)")
                        Me.Add(TypageProtocolePeseeCL.AR11, "AR11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AT11, "AT11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AZ11Lacto, "AZ11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AZ9, "AZ9 (9 p)")
                        Me.Add(TypageProtocolePeseeCL.B11, "B11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR11, "BR11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR8, "BR8 (8 p)")
                        Me.Add(TypageProtocolePeseeCL.BR6, "BR6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ11Compteur, "BZ11 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ11Lacto, "BZ11 Lact.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ9Lacto, "BZ9 Lact.(9 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ6, "CZ6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ8, "CZ8 (8 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Compteur, "CZ11 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Lacto, "CZ11 Lact. (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AT6, "AT6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.AT9, "AT9 (9 p)")
                        Me.Add(TypageProtocolePeseeCL.B6, "B6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.B8, "B8 (8 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ6, "BZ6 (6 p)")
                    ' 2018 is the 2017 list with A11Monotraite inserted after A11Compteur, the
                    ' only year branch that registers it.
                    Case 2018
                        Me.Add(TypageProtocolePeseeCL.A11, "A11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.A11Compteur, "A11 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.A11Monotraite, "A11 Monotraite (11 p)")
                        Me.Add(TypageProtocolePeseeCL.A6TruTest, "A6 TruTest (6 p)")
                        Me.Add(TypageProtocolePeseeCL.A9, "A9 (9 p)")
                        Me.Add(TypageProtocolePeseeCL.AR6, "AR6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.AR8, "AR8 (8 p)")
                        Me.Add(TypageProtocolePeseeCL.AR11, "AR11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AT11, "AT11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AZ11Lacto, "AZ11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AZ9, "AZ9 (9 p)")
                        Me.Add(TypageProtocolePeseeCL.B11, "B11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR11, "BR11 (11 p)")
                        Me.Add(TypageProtocolePeseeCL.BR8, "BR8 (8 p)")
                        Me.Add(TypageProtocolePeseeCL.BR6, "BR6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ11Compteur, "BZ11 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ11Lacto, "BZ11 Lact.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ9Lacto, "BZ9 Lact.(9 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ6, "CZ6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ8, "CZ8 (8 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Compteur, "CZ11 Compt.(11 p)")
                        Me.Add(TypageProtocolePeseeCL.CZ11Lacto, "CZ11 Lact. (11 p)")
                        Me.Add(TypageProtocolePeseeCL.AT6, "AT6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.AT9, "AT9 (9 p)")
                        Me.Add(TypageProtocolePeseeCL.B6, "B6 (6 p)")
                        Me.Add(TypageProtocolePeseeCL.B8, "B8 (8 p)")
                        Me.Add(TypageProtocolePeseeCL.BZ6, "BZ6 (6 p)")
                End Select
            End If

        End Sub
#End Region

#Region " => Constructor Implementation - Properties - Methods Implementation"
        ''' <summary>
        ''' Called by the runtime formatter during deserialization; handing info and context to the
        ''' base constructor restores the stored entries and comparer. It is private because only
        ''' the formatter reaches it.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
        ''' <summary>
        ''' The attribute matches the one on the base override; the body only delegates, so the
        ''' serialized form is exactly the base Dictionary's.
        ''' </summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Derives a protocol from three codes: the first letter picks A, B or C, the second code
        ''' picks a sub-group (empty, R, T or Z), the frequency text picks the variant, and
        ''' bCodeClef picks between Compteur and Lacto-style results where both exist. Any
        ''' combination not listed yields NonDefini rather than an exception.
        ''' </summary>
        Public Shared Function GetTypeContratCL( _
            ByVal sResponsableMesure As String, _
            ByVal sNombreTraiteObserve As String, _
            ByVal sFrequencePassage As String, _
            ByVal bCodeClef As Boolean) As TypageProtocolePeseeCL

            ' Each string is trimmed before matching, so surrounding spaces are ignored. A Nothing
            ' argument throws NullReferenceException here, before any branch is tried.
            sResponsableMesure = sResponsableMesure.Trim
            sNombreTraiteObserve = sNombreTraiteObserve.Trim
            sFrequencePassage = sFrequencePassage.Trim

            ' Option Compare Binary makes these Select Case matches case-sensitive ordinal
            ' comparisons, so "a" falls to Case Else and returns NonDefini.
            Select Case sResponsableMesure
                Case "A"
                    ' Under A, the second code may be empty, R, T or Z; each sub-group accepts its
                    ' own set of frequencies.
                    Select Case sNombreTraiteObserve
                        Case String.Empty
                            ' Frequencies are compared as text, not numbers, so "09" or "11.0"
                            ' match nothing and end in NonDefini.
                            If sFrequencePassage = "11" Then
                                ' bCodeClef matters under A only for frequency 11: ("A", "", "11",
                                ' True) gives A11Compteur and False gives A11. Frequency 12
                                ' returns A12 whatever the flag.
                                If bCodeClef Then
                                    Return TypageProtocolePeseeCL.A11Compteur
                                Else
                                    Return TypageProtocolePeseeCL.A11
                                End If
                            ElseIf sFrequencePassage = "12" Then
                                Return TypageProtocolePeseeCL.A12
                            ElseIf sFrequencePassage = "9" Then
                                Return TypageProtocolePeseeCL.A9
                            ElseIf sFrequencePassage = "6" Then
                                ' Frequency 6 with an empty second code maps to A6TruTest; there
                                ' is no other A6 value.
                                Return TypageProtocolePeseeCL.A6TruTest
                            Else
                                Return TypageProtocolePeseeCL.NonDefini
                            End If
                        ' The R branch covers frequencies 11, 12, 9, 8 and 6; every result here is
                        ' in EstProtocoleRobot's True list.
                        Case "R"
                            If sFrequencePassage = "11" Then
                                Return TypageProtocolePeseeCL.AR11
                            ElseIf sFrequencePassage = "12" Then
                                Return TypageProtocolePeseeCL.AR12
                            ElseIf sFrequencePassage = "9" Then
                                Return TypageProtocolePeseeCL.AR9
                            ElseIf sFrequencePassage = "8" Then
                                Return TypageProtocolePeseeCL.AR8
                            ElseIf sFrequencePassage = "6" Then
                                Return TypageProtocolePeseeCL.AR6
                            Else
                                Return TypageProtocolePeseeCL.NonDefini
                            End If
                        ' T is the only A sub-group that accepts frequency 5, giving AT5.
                        Case "T"
                            If sFrequencePassage = "11" Then
                                Return TypageProtocolePeseeCL.AT11
                            ElseIf sFrequencePassage = "12" Then
                                Return TypageProtocolePeseeCL.AT12
                            ElseIf sFrequencePassage = "9" Then
                                Return TypageProtocolePeseeCL.AT9
                            ElseIf sFrequencePassage = "6" Then
                                Return TypageProtocolePeseeCL.AT6
                            ElseIf sFrequencePassage = "5" Then
                                Return TypageProtocolePeseeCL.AT5
                            Else
                                Return TypageProtocolePeseeCL.NonDefini
                            End If
                        ' Z under A ignores bCodeClef: "11" always gives AZ11Lacto, and there is
                        ' no AZ Compteur value.
                        Case "Z"
                            If sFrequencePassage = "11" Then
                                Return TypageProtocolePeseeCL.AZ11Lacto
                            ElseIf sFrequencePassage = "12" Then
                                Return TypageProtocolePeseeCL.AZ12Lacto
                            ElseIf sFrequencePassage = "9" Then
                                Return TypageProtocolePeseeCL.AZ9
                            Else
                                Return TypageProtocolePeseeCL.NonDefini
                            End If
                        ' Any other second code under A, for example "X", returns NonDefini.
                        Case Else
                            Return TypageProtocolePeseeCL.NonDefini
                    End Select
                ' B accepts R, Z and an empty second code; T falls to Case Else, so ("B", "T",
                ' "11", False) returns NonDefini.
                Case "B"
                    Select Case sNombreTraiteObserve
                        ' BR covers 11, 12, 9, 8, 6 and 5, the widest frequency range of any
                        ' sub-group.
                        Case "R"
                            If sFrequencePassage = "11" Then
                                Return TypageProtocolePeseeCL.BR11
                            ElseIf sFrequencePassage = "12" Then
                                Return TypageProtocolePeseeCL.BR12
                            ElseIf sFrequencePassage = "9" Then
                                Return TypageProtocolePeseeCL.BR9
                            ElseIf sFrequencePassage = "8" Then
                                Return TypageProtocolePeseeCL.BR8
                            ElseIf sFrequencePassage = "6" Then
                                Return TypageProtocolePeseeCL.BR6
                            ElseIf sFrequencePassage = "5" Then
                                Return TypageProtocolePeseeCL.BR5
                            Else
                                Return TypageProtocolePeseeCL.NonDefini
                            End If
                        ' Under BZ the flag splits frequencies 11 and 9: ("B ", " Z", "9", True)
                        ' trims to B, Z, 9 and returns BZ9Compteur, while False returns BZ9Lacto.
                        ' Frequency 6 gives BZ6 either way.
                        Case "Z"
                            If sFrequencePassage = "11" Then
                                If bCodeClef Then
                                    Return TypageProtocolePeseeCL.BZ11Compteur
                                Else
                                    Return TypageProtocolePeseeCL.BZ11Lacto
                                End If
                            ElseIf sFrequencePassage = "9" Then
                                If bCodeClef Then
                                    Return TypageProtocolePeseeCL.BZ9Compteur
                                Else
                                    Return TypageProtocolePeseeCL.BZ9Lacto
                                End If
                            ElseIf sFrequencePassage = "6" Then
                                Return TypageProtocolePeseeCL.BZ6
                            Else
                                Return TypageProtocolePeseeCL.NonDefini
                            End If
                        ' An empty second code under B accepts 11, 12, 6 and 8; 9 is not accepted
                        ' here and returns NonDefini.
                        Case String.Empty
                            If sFrequencePassage = "11" Then
                                Return TypageProtocolePeseeCL.B11
                            ElseIf sFrequencePassage = "12" Then
                                Return TypageProtocolePeseeCL.B12
                            ElseIf sFrequencePassage = "6" Then                                'nv protocole
                                Return TypageProtocolePeseeCL.B6
                            ElseIf sFrequencePassage = "8" Then                                'nv protocole
                                Return TypageProtocolePeseeCL.B8
                            Else
                                Return TypageProtocolePeseeCL.NonDefini
                            End If
                        Case Else
                            Return TypageProtocolePeseeCL.NonDefini
                    End Select
                ' C accepts only Z as second code, so ("C", "", "11", False) returns NonDefini.
                Case "C"
                    Select Case sNombreTraiteObserve
                        Case "Z"
                            ' For CZ the flag splits 11, 12 and 9: ("C", "Z", "12", True) gives
                            ' CZ12Compteur and False gives CZ12Lacto. Frequencies 8 and 6 return
                            ' CZ8 and CZ6 regardless of the flag.
                            If sFrequencePassage = "11" Then
                                If bCodeClef Then
                                    Return TypageProtocolePeseeCL.CZ11Compteur
                                Else
                                    Return TypageProtocolePeseeCL.CZ11Lacto
                                End If
                            ElseIf sFrequencePassage = "12" Then
                                If bCodeClef Then
                                    Return TypageProtocolePeseeCL.CZ12Compteur
                                Else
                                    Return TypageProtocolePeseeCL.CZ12Lacto
                                End If
                            ElseIf sFrequencePassage = "9" Then
                                If bCodeClef Then
                                    Return TypageProtocolePeseeCL.CZ9Compteur
                                Else
                                    Return TypageProtocolePeseeCL.CZ9Lacto
                                End If
                            ElseIf sFrequencePassage = "8" Then
                                Return TypageProtocolePeseeCL.CZ8
                            ElseIf sFrequencePassage = "6" Then
                                Return TypageProtocolePeseeCL.CZ6
                            Else
                                Return TypageProtocolePeseeCL.NonDefini
                            End If
                        Case Else
                            Return TypageProtocolePeseeCL.NonDefini
                    End Select
                ' Any other first code, including an empty string, returns NonDefini.
                Case Else
                    Return TypageProtocolePeseeCL.NonDefini
            End Select
        End Function

        ''' <summary>
        ''' Returns True only for the AR and BR values, which are exactly the results
        ''' GetTypeContratCL produces when the second code is "R". A new R-coded protocol must be
        ''' added to the first Case, otherwise it falls to Case Else and returns False.
        ''' </summary>
        Public Shared Function EstProtocoleRobot( _
         ByVal prot As TypageProtocolePeseeCL) As Boolean

            Select Case prot

                Case TypageProtocolePeseeCL.AR11, _
                     TypageProtocolePeseeCL.AR12, _
                     TypageProtocolePeseeCL.BR11, _
                     TypageProtocolePeseeCL.BR12, _
                     TypageProtocolePeseeCL.AR9, _
                     TypageProtocolePeseeCL.BR9, _
                     TypageProtocolePeseeCL.BR8, _
                     TypageProtocolePeseeCL.BR6, _
                     TypageProtocolePeseeCL.BR5, _
                     TypageProtocolePeseeCL.AR6, _
                     TypageProtocolePeseeCL.AR8
                    Return True

                ' Every explicit False case below has the same effect as Case Else; each value is
                ' listed on its own, so every protocol the class knows appears somewhere in this
                ' Select.
                Case TypageProtocolePeseeCL.NonDefini
                    Return False

                Case TypageProtocolePeseeCL.A11
                    Return False

                Case TypageProtocolePeseeCL.A12
                    Return False

                Case TypageProtocolePeseeCL.A9
                    Return False

                Case TypageProtocolePeseeCL.AT11
                    Return False

                Case TypageProtocolePeseeCL.AT12
                    Return False

                Case TypageProtocolePeseeCL.B11
                    Return False

                Case TypageProtocolePeseeCL.B12
                    Return False

                Case TypageProtocolePeseeCL.CZ11Lacto
                    Return False

                Case TypageProtocolePeseeCL.CZ12Lacto
                    Return False

                Case TypageProtocolePeseeCL.CZ11Compteur
                    Return False

                Case TypageProtocolePeseeCL.CZ12Compteur
                    Return False

                Case TypageProtocolePeseeCL.AZ11Lacto
                    Return False

                Case TypageProtocolePeseeCL.AZ12Lacto
                    Return False

                Case TypageProtocolePeseeCL.BZ11Lacto
                    Return False

                Case TypageProtocolePeseeCL.BZ9Lacto
                    Return False

                Case TypageProtocolePeseeCL.AZ9
                    Return False

                Case TypageProtocolePeseeCL.AT5
                    Return False

                Case TypageProtocolePeseeCL.CZ9Lacto
                    Return False

                Case TypageProtocolePeseeCL.CZ9Compteur
                    Return False

                Case TypageProtocolePeseeCL.BZ11Compteur
                    Return False

                Case TypageProtocolePeseeCL.BZ9Compteur
                    Return False

                Case TypageProtocolePeseeCL.A11Compteur
                    Return False

                Case TypageProtocolePeseeCL.A6TruTest
                    Return False

                Case TypageProtocolePeseeCL.CZ6
                    Return False

                Case TypageProtocolePeseeCL.CZ8
                    Return False

                Case TypageProtocolePeseeCL.AT6
                    Return False

                Case TypageProtocolePeseeCL.AT9
                    Return False

                Case TypageProtocolePeseeCL.B6
                    Return False

                Case TypageProtocolePeseeCL.B8
                    Return False

                Case TypageProtocolePeseeCL.BZ6
                    Return False
                Case TypageProtocolePeseeCL.A11Monotraite
                    Return False
                ' Values not named above, such as enum values added later or integers cast to the
                ' enum type, return False.
                Case Else
                    Return False
            End Select

        End Function
#End Region

    End Class
#End Region

End Namespace
