' Upgrades the 'belterex' schema of a SQL Server database one version at a time by plugging
' schema-specific pieces into BaseSqlServerUpgrader. The constructor gives the base class a new
' data worker, a checker, a fixed numeric setting and the version dictionary. The overrides supply
' the display label, decide which SQL check commands belong to this schema, and turn the
' database's current version into the updater for the next single step. LoadUpdater throws for a
' version with no matching step instead of skipping ahead.
Imports GallaTor
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Lordaren.Belterex.Data.Updates

Namespace Lordaren.Belterex.Data
    ''' <summary>
    ''' Sealed, so the version mapping below cannot be changed by subclassing. The generic arguments
    ''' fix the worker type to BelterexDataWorker and the type returned by LoadUpdater to
    ''' BaseSqlServerUpdater.
    ''' </summary>
    Public NotInheritable Class BelterexDataUpgrader
        Inherits BaseSqlServerUpgrader(Of BelterexDataWorker, BaseSqlServerUpdater)

        Public Sub New(ByVal dbUid As String, ByVal dbDic As DBVersionDictionary)
            ' Each upgrader gets its own worker from BelterexDataWorker.NewInstance() and its own
            ' BelterexDataChecker. dbUid, dbDic and the value 3600 go to the base constructor
            ' unchanged, so what they govern is decided there.
            MyBase.New(dbUid, BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 3600, dbDic)
        End Sub

        Public Overrides ReadOnly Property Libelle As String
            Get
                ' The label is a fixed French string. It is the same for every instance and is not
                ' derived from dbUid.
                Return "Base EDE - Schéma 'belterex'"
            End Get
        End Property

        ''' <summary>
        ''' Keeps only check commands whose module name starts with "belterex", compared ordinally
        ''' and ignoring case, so "Belterex_Cheptel" passes and "xbelterex" does not.
        ''' </summary>
        Protected Overrides Function FilterSqlCheckCommands(ByVal elt As SqlCheckCommand) As Boolean
            ' The null-conditional operator makes a Nothing element produce a null Boolean?, which
            ' converts to False on return, so such elements are dropped instead of raising an
            ' exception.
            Return elt?.ModuleName.StartsWith("belterex", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Maps the version the database is at now to the updater that raises it by exactly one
        ''' version. For example, a database at version 37 gets Version0037To0038Updater, which
        ''' brings it to 38. A new object is created on each call, so no updater instance is shared
        ''' between steps or between calls.
        ''' </summary>
        Protected Overrides Function LoadUpdater(databaseVersion As DBVersion) As BaseSqlServerUpdater
            ' Every Case assigns this variable and Case Else throws, so it is always set when the
            ' Return is reached.
            Dim docSpecificUpdater As BaseSqlServerUpdater

            ' Only databaseVersion.Value takes part in the choice. Values 0 through 63 and 65
            ' through 110 are handled, and each handled value n yields the step from n to n+1.
            Select Case databaseVersion.Value
                Case 0
                    ' A value of 0 starts the chain, so a database that reports version 0 receives
                    ' the first step and is taken to 1.
                    docSpecificUpdater = New Version0000To0001Updater()
                Case 1
                    docSpecificUpdater = New Version0001To0002Updater()
                Case 2
                    docSpecificUpdater = New Version0002To0003Updater()
                Case 3
                    docSpecificUpdater = New Version0003To0004Updater()
                Case 4
                    docSpecificUpdater = New Version0004To0005Updater()
                Case 5
                    docSpecificUpdater = New Version0005To0006Updater()
                Case 6
                    docSpecificUpdater = New Version0006To0007Updater()
                Case 7
                    docSpecificUpdater = New Version0007To0008Updater()
                Case 8
                    docSpecificUpdater = New Version0008To0009Updater()
                Case 9
                    docSpecificUpdater = New Version0009To0010Updater()
                Case 10
                    docSpecificUpdater = New Version0010To0011Updater()
                Case 11
                    docSpecificUpdater = New Version0011To0012Updater()
                Case 12
                    ' Step 12 to 13 is the only step here built from the generic
                    ' SimpleVersionUpdater, with the source and target versions passed as
                    ' arguments instead of a dedicated class. Both numbers must stay consistent
                    ' with this Case value and the next one, 13.
                    docSpecificUpdater = New SimpleVersionUpdater(12, 13)
                Case 13
                    ' Dedicated class names resume here and follow the same scheme throughout: the
                    ' class for step n carries n and n+1, each padded to four digits.
                    docSpecificUpdater = New Version0013To0014Updater()
                Case 14
                    docSpecificUpdater = New Version0014To0015Updater()
                Case 15
                    docSpecificUpdater = New Version0015To0016Updater()
                Case 16
                    docSpecificUpdater = New Version0016To0017Updater()
                Case 17
                    docSpecificUpdater = New Version0017To0018Updater()
                Case 18
                    docSpecificUpdater = New Version0018To0019Updater()
                Case 19
                    docSpecificUpdater = New Version0019To0020Updater()
                Case 20
                    docSpecificUpdater = New Version0020To0021Updater()
                Case 21
                    docSpecificUpdater = New Version0021To0022Updater()
                Case 22
                    docSpecificUpdater = New Version0022To0023Updater()
                Case 23
                    docSpecificUpdater = New Version0023To0024Updater()
                Case 24
                    docSpecificUpdater = New Version0024To0025Updater()
                Case 25
                    docSpecificUpdater = New Version0025To0026Updater()
                Case 26
                    docSpecificUpdater = New Version0026To0027Updater()
                Case 27
                    docSpecificUpdater = New Version0027To0028Updater()
                Case 28
                    docSpecificUpdater = New Version0028To0029Updater()
                Case 29
                    docSpecificUpdater = New Version0029To0030Updater()
                Case 30
                    docSpecificUpdater = New Version0030To0031Updater()
                Case 31
                    docSpecificUpdater = New Version0031To0032Updater()
                Case 32
                    docSpecificUpdater = New Version0032To0033Updater()
                Case 33
                    docSpecificUpdater = New Version0033To0034Updater()
                Case 34
                    docSpecificUpdater = New Version0034To0035Updater()
                Case 35
                    docSpecificUpdater = New Version0035To0036Updater()
                Case 36
                    docSpecificUpdater = New Version0036To0037Updater()
                Case 37
                    docSpecificUpdater = New Version0037To0038Updater()
                Case 38
                    docSpecificUpdater = New Version0038To0039Updater()
                Case 39
                    docSpecificUpdater = New Version0039To0040Updater()
                Case 40
                    docSpecificUpdater = New Version0040To0041Updater()
                Case 41
                    docSpecificUpdater = New Version0041To0042Updater()
                Case 42
                    docSpecificUpdater = New Version0042To0043Updater()
                Case 43
                    docSpecificUpdater = New Version0043To0044Updater()
                Case 44
                    docSpecificUpdater = New Version0044To0045Updater()
                Case 45
                    docSpecificUpdater = New Version0045To0046Updater()
                Case 46
                    docSpecificUpdater = New Version0046To0047Updater()
                Case 47
                    docSpecificUpdater = New Version0047To0048Updater()
                Case 48
                    docSpecificUpdater = New Version0048To0049Updater()
                Case 49
                    docSpecificUpdater = New Version0049To0050Updater()
                Case 50
                    docSpecificUpdater = New Version0050To0051Updater()
                Case 51
                    docSpecificUpdater = New Version0051To0052Updater()
                Case 52
                    docSpecificUpdater = New Version0052To0053Updater()
                Case 53
                    docSpecificUpdater = New Version0053To0054Updater()
                Case 54
                    docSpecificUpdater = New Version0054To0055Updater()
                Case 55
                    docSpecificUpdater = New Version0055To0056Updater()
                Case 56
                    docSpecificUpdater = New Version0056To0057Updater()
                Case 57
                    docSpecificUpdater = New Version0057To0058Updater()
                Case 58
                    docSpecificUpdater = New Version0058To0059Updater()
                Case 59
                    docSpecificUpdater = New Version0059To0060Updater()
                Case 60
                    docSpecificUpdater = New Version0060To0061Updater()
                Case 61
                    docSpecificUpdater = New Version0061To0062Updater()
                Case 62
                    docSpecificUpdater = New Version0062To0063Updater()
                Case 63
                    ' A database raised by this step ends at 64. A later call with 64 reaches Case
                    ' Else, so a chain passing through this method stops at 64.
                    docSpecificUpdater = New Version0063To0064Updater()
                ' No file holds Version0064To0065Updater and the steps beside it don't tell what it did,
                ' so version 64 has no Case: a database at 64 is refused by Case Else.
                Case 65
                    ' The chain picks up again at 65. A database already at 65 or above keeps
                    ' upgrading step by step, unaffected by the gap below it.
                    docSpecificUpdater = New Version0065To0066Updater()
                Case 66
                    docSpecificUpdater = New Version0066To0067Updater()
                Case 67
                    docSpecificUpdater = New Version0067To0068Updater()
                Case 68
                    docSpecificUpdater = New Version0068To0069Updater()
                Case 69
                    docSpecificUpdater = New Version0069To0070Updater()
                Case 70
                    docSpecificUpdater = New Version0070To0071Updater()
                Case 71
                    docSpecificUpdater = New Version0071To0072Updater()
                Case 72
                    docSpecificUpdater = New Version0072To0073Updater()
                Case 73
                    docSpecificUpdater = New Version0073To0074Updater()
                Case 74
                    docSpecificUpdater = New Version0074To0075Updater()
                Case 75
                    docSpecificUpdater = New Version0075To0076Updater()
                Case 76
                    docSpecificUpdater = New Version0076To0077Updater()
                Case 77
                    docSpecificUpdater = New Version0077To0078Updater()
                Case 78
                    docSpecificUpdater = New Version0078To0079Updater()
                Case 79
                    docSpecificUpdater = New Version0079To0080Updater()
                Case 80
                    docSpecificUpdater = New Version0080To0081Updater()
                Case 81
                    docSpecificUpdater = New Version0081To0082Updater()
                Case 82
                    docSpecificUpdater = New Version0082To0083Updater()
                Case 83
                    docSpecificUpdater = New Version0083To0084Updater()
                Case 84
                    docSpecificUpdater = New Version0084To0085Updater()
                Case 85
                    docSpecificUpdater = New Version0085To0086Updater()
                Case 86
                    docSpecificUpdater = New Version0086To0087Updater()
                Case 87
                    docSpecificUpdater = New Version0087To0088Updater()
                Case 88
                    docSpecificUpdater = New Version0088To0089Updater()
                Case 89
                    docSpecificUpdater = New Version0089To0090Updater()
                Case 90
                    docSpecificUpdater = New Version0090To0091Updater()
                Case 91
                    docSpecificUpdater = New Version0091To0092Updater()
                Case 92
                    docSpecificUpdater = New Version0092To0093Updater()
                Case 93
                    docSpecificUpdater = New Version0093To0094Updater()
                Case 94
                    docSpecificUpdater = New Version0094To0095Updater()
                Case 95
                    docSpecificUpdater = New Version0095To0096Updater()
                Case 96
                    docSpecificUpdater = New Version0096To0097Updater()
                Case 97
                    docSpecificUpdater = New Version0097To0098Updater()
                Case 98
                    docSpecificUpdater = New Version0098To0099Updater()
                Case 99
                    docSpecificUpdater = New Version0099To0100Updater()
                Case 100
                    docSpecificUpdater = New Version0100To0101Updater()
                Case 101
                    docSpecificUpdater = New Version0101To0102Updater()
                Case 102
                    docSpecificUpdater = New Version0102To0103Updater()
                Case 103
                    docSpecificUpdater = New Version0103To0104Updater()
                Case 104
                    docSpecificUpdater = New Version0104To0105Updater()
                Case 105
                    docSpecificUpdater = New Version0105To0106Updater()
                Case 106
                    docSpecificUpdater = New Version0106To0107Updater()
                Case 107
                    docSpecificUpdater = New Version0107To0108Updater()
                Case 108
                    docSpecificUpdater = New Version0108To0109Updater()
                Case 109
                    docSpecificUpdater = New Version0109To0110Updater()
                Case 110
                    ' This is the highest step mapped: a database at 110 is taken to 111. Since
                    ' 111 has no Case, a database at 111 or above makes this method throw.
                    ' Extending the chain means adding a Case 111 together with its own updater
                    ' class.
                    docSpecificUpdater = New Version0110To0111Updater()

                ' Reached for any value outside the listed Cases, such as 64, 111 or a negative
                ' number, so an unknown version is reported instead of guessed.
                Case Else
                    ' The French message gets the version value in place of {0} through the
                    ' ToFormatInvariant extension. The InvalidOperationException propagates to
                    ' whatever called LoadUpdater.
                    Throw New InvalidOperationException("Le script de mise à jour de la base 'EDE (belterex)' vers la version {0} n'est pas pris en charge.".ToFormatInvariant(databaseVersion.Value))
            End Select

            ' Exactly one updater comes back per call, covering a single step. Going from 0 to 63
            ' therefore involves 63 separate updaters, one per version.
            Return docSpecificUpdater
        End Function
    End Class
End Namespace
