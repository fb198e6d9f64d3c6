Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Lordaren.Elevage.Data.Updates

Namespace Lordaren.Elevage.Data
    ''' <summary>
    ''' Mise à jour de la base de données,
    ''' </summary>
    Public NotInheritable Class EdeDataUpgrader
        Inherits BaseSqlServerUpgrader(Of EdeDataWorker, BaseSqlServerUpdater)

        ''' <summary>
        ''' The database identifier and version dictionary go straight to the base class, together
        ''' with an EDE worker and an EDE checker.
        ''' </summary>
        Public Sub New(dbUid As String, dbDic As DBVersionDictionary)
            ' The two generic arguments of the base class fix EdeDataWorker as the worker type and
            ' BaseSqlServerUpdater as the step type, which is why LoadUpdater returns
            ' BaseSqlServerUpdater. A new EdeDataChecker is built for each upgrader, and 3600 is
            ' passed unchanged from here, the same for every instance.
            MyBase.New(dbUid, EdeDataWorker.NewInstance, New EdeDataChecker, 3600, dbDic)
        End Sub

        ''' <summary>
        ''' The label says the 'belterex' schema is excluded, so keep its wording in step with
        ''' FilterSqlCheckCommands.
        ''' </summary>
        Public Overrides ReadOnly Property Libelle As String
            Get
                ' The text is a constant, so every instance returns it whatever dbUid or
                ' dictionary it was built with, and two upgraders for different databases show the
                ' same label.
                Return "Base EDE - sauf schéma 'belterex'"
            End Get
        End Property

        ''' <summary>
        ''' Checks whose module name starts with "belterex", in any letter case, give False here (for
        ''' example "BELTEREX_Animaux"); all others give True. A Nothing element also gives True: the
        ''' null-conditional yields Nothing, GetValueOrDefault turns that into False, and Not flips
        ''' it.
        ''' </summary>
        Protected Overrides Function FilterSqlCheckCommands(elt As SqlCheckCommand) As Boolean
            ' Only a prefix is tested, so a module named "dbo_belterex" is kept while "Belterex"
            ' on its own is dropped. OrdinalIgnoreCase compares the characters without any culture
            ' rules. The ?. guards elt only, so a check whose ModuleName is Nothing reaches
            ' StartsWith on a null string and raises NullReferenceException instead of being kept.
            Return Not (elt?.ModuleName.StartsWith("belterex", StringComparison.OrdinalIgnoreCase)).GetValueOrDefault()
        End Function

        ''' <summary>
        ''' Each case returns the single step from version N to N+1. Versions 0 through 83 have
        ''' exactly one case each, so the highest version this code can produce is 84.
        ''' </summary>
        Protected Overrides Function LoadUpdater(databaseVersion As DBVersion) As BaseSqlServerUpdater
            ' Only the integer in databaseVersion.Value is used. One call yields one step, so a
            ' database at 81 needs three calls, with 81, 82 and 83, to reach 84, and each call
            ' must be made with the version left by the step before it.
            Select Case databaseVersion.Value

                ' 0 is the lowest value with a case, so a database recorded at version 0 goes
                ' through all 84 steps in order before it reaches 84.
                Case 0
                    Return New Version0000To0001Updater

                Case 1
                    Return New Version0001To0002Updater

                Case 2
                    Return New Version0002To0003Updater

                ' Steps 3→4, 10→11, 11→12 and 41→42 use SimpleVersionUpdater, which adds no SQL
                ' commands and only carries the version pair.
                Case 3
                    ' The two arguments repeat the case value and the next version, the same pair
                    ' that the class names of the neighbouring steps carry.
                    Return New SimpleVersionUpdater(3, 4)

                Case 4
                    Return New Version0004To0005Updater

                Case 5
                    Return New Version0005To0006Updater

                Case 6
                    Return New Version0006To0007Updater

                Case 7
                    Return New Version0007To0008Updater

                Case 8
                    Return New Version0008To0009Updater

                Case 9
                    Return New Version0009To0010Updater

                ' Cases 10 and 11 are two pass-through steps in a row, so a database at 10 goes
                ' 10→11→12 through two SimpleVersionUpdater objects before the next step class is
                ' used.
                Case 10
                    Return New SimpleVersionUpdater(10, 11)

                Case 11
                    Return New SimpleVersionUpdater(11, 12)

                ' Every case builds a new updater on each call, so no step object is reused or
                ' shared between two upgrades. The empty parentheses used from here on make no
                ' difference to the call.
                Case 12
                    Return New Version0012To0013Updater()

                Case 13
                    Return New Version0013To0014Updater()

                Case 14
                    Return New Version0014To0015Updater()

                Case 15
                    Return New Version0015To0016Updater()

                Case 16
                    Return New Version0016To0017Updater()

                Case 17
                    Return New Version0017To0018Updater()

                Case 18
                    Return New Version0018To0019Updater()

                Case 19
                    Return New Version0019To0020Updater()

                Case 20
                    Return New Version0020To0021Updater()

                Case 21
                    Return New Version0021To0022Updater()

                Case 22
                    Return New Version0022To0023Updater()

                Case 23
                    Return New Version0023To0024Updater()

                Case 24
                    Return New Version0024To0025Updater()

                Case 25
                    Return New Version0025To0026Updater()

                Case 26
                    Return New Version0026To0027Updater()

                Case 27
                    Return New Version0027To0028Updater()

                Case 28
                    Return New Version0028To0029Updater()

                Case 29
                    Return New Version0029To0030Updater()

                Case 30
                    Return New Version0030To0031Updater()

                Case 31
                    Return New Version0031To0032Updater()

                Case 32
                    Return New Version0032To0033Updater()

                Case 33
                    Return New Version0033To0034Updater()

                Case 34
                    Return New Version0034To0035Updater()

                Case 35
                    Return New Version0035To0036Updater()

                Case 36
                    Return New Version0036To0037Updater()

                Case 37
                    Return New Version0037To0038Updater()

                Case 38
                    Return New Version0038To0039Updater()

                Case 39
                    Return New Version0039To0040Updater()

                Case 40
                    Return New Version0040To0041Updater()

                ' This pass-through sits between the 40→41 and 42→43 steps, so a database at 40
                ' still needs three calls to reach 43, one of them this one.
                Case 41
                    Return New SimpleVersionUpdater(41, 42)

                Case 42
                    Return New Version0042To0043Updater()

                Case 43
                    Return New Version0043To0044Updater()

                Case 44
                    Return New Version0044To0045Updater()

                Case 45
                    Return New Version0045To0046Updater()

                Case 46
                    Return New Version0046To0047Updater()

                Case 47
                    Return New Version0047To0048Updater()

                Case 48
                    Return New Version0048To0049Updater()

                Case 49
                    Return New Version0049To0050Updater()

                Case 50
                    Return New Version0050To0051Updater()

                Case 51
                    Return New Version0051To0052Updater()

                Case 52
                    Return New Version0052To0053Updater()

                Case 53
                    Return New Version0053To0054Updater()

                Case 54
                    Return New Version0054To0055Updater()

                Case 55
                    Return New Version0055To0056Updater()

                Case 56
                    Return New Version0056To0057Updater()

                Case 57
                    Return New Version0057To0058Updater()

                Case 58
                    Return New Version0058To0059Updater()

                Case 59
                    Return New Version0059To0060Updater()

                Case 60
                    Return New Version0060To0061Updater()

                Case 61
                    Return New Version0061To0062Updater()

                Case 62
                    Return New Version0062To0063Updater()

                Case 63
                    Return New Version0063To0064Updater()

                Case 64
                    Return New Version0064To0065Updater()

                Case 65
                    Return New Version0065To0066Updater()

                Case 66
                    Return New Version0066To0067Updater()

                Case 67
                    Return New Version0067To0068Updater()

                Case 68
                    Return New Version0068To0069Updater()

                Case 69
                    Return New Version0069To0070Updater()

                Case 70
                    Return New Version0070To0071Updater()

                Case 71
                    Return New Version0071To0072Updater()

                Case 72
                    Return New Version0072To0073Updater()

                Case 73
                    Return New Version0073To0074Updater()

                Case 74
                    Return New Version0074To0075Updater()

                Case 75
                    Return New Version0075To0076Updater()

                Case 76
                    Return New Version0076To0077Updater()

                Case 77
                    Return New Version0077To0078Updater()

                Case 78
                    Return New Version0078To0079Updater()

                Case 79
                    Return New Version0079To0080Updater()

                Case 80
                    Return New Version0080To0081Updater()

                Case 81
                    Return New Version0081To0082Updater()

                Case 82
                    Return New Version0082To0083Updater()

                ' This is the last case, so 83 is the highest stored version that still gets a
                ' step. If LoadUpdater is asked for 84, it falls to Case Else.
                Case 83
                    Return New Version0083To0084Updater()

                ' Any other stored value throws, whether it is negative, 84 or higher. Supporting
                ' version 85 needs a new Case 84 returning the 84→85 step.
                Case Else
                    ' Throwing here means the method never returns Nothing, so callers need no
                    ' null check on its result. The stored value is put in place of {0}, so a
                    ' database recorded at 90 produces a message naming 90, and one recorded at -1
                    ' a message naming -1.
                    Throw New InvalidOperationException("Le script de mise à jour de la base 'EDE' vers la version {0} n'est pas pris en charge.".ToFormatInvariant(databaseVersion.Value))

            End Select
        End Function

    End Class
End Namespace
