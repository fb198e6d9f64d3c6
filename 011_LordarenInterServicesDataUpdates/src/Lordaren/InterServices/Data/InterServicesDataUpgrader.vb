Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions.StringExtensions

Namespace Lordaren.InterServices.Data
    ''' <summary>
    ''' Picks, from the database's current version, the updater that moves it exactly one version
    ''' forward.
    ''' </summary>
    Public NotInheritable Class InterServicesDataUpgrader
        Inherits BaseSqlServerUpgrader(Of InterServicesDataWorker, BaseSqlServerUpdater)

        ''' <summary>
        ''' The base receives, in this order, the database identifier, a worker from
        ''' InterServicesDataWorker.NewInstance(), a new InterServicesDataChecker, the fixed value
        ''' 3600 and the version dictionary. dbUid and dbDic are passed on unchanged, and the class
        ''' keeps no fields of its own.
        ''' </summary>
        Public Sub New(ByVal dbUid As String, ByVal dbDic As DBVersionDictionary)
            ' Each dedicated updater that LoadUpdater builds creates its worker and checker with
            ' these same two calls, as Version0101To0102Updater shows, so the upgrader and those
            ' updaters use the same types. Changing the worker or checker here alone would break
            ' that pairing.
            MyBase.New(dbUid, InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 3600, dbDic)
        End Sub

        ''' <summary>
        ''' Read-only label for this database. The getter returns the same literal on every call and
        ''' does not depend on any constructor argument.
        ''' </summary>
        Public Overrides ReadOnly Property Libelle As String
            Get
                ' This label is separate from the 'INTER_SERVICES' name in the error message at
                ' the end of LoadUpdater, so renaming one leaves the other as it is.
                Return "Base INTERSERVICES"
            End Get
        End Property

        ''' <summary>
        ''' Every Case N returns the step from N to N+1, with no gap from 0 to 185. Any other value,
        ''' including 186 and above, gets no updater and reaches the Throw. A new step needs a Case
        ''' 186 whose updater goes from 186 to 187.
        ''' </summary>
        Protected Overrides Function LoadUpdater(databaseVersion As DBVersion) As BaseSqlServerUpdater

            ' Being Protected Overrides, this method is called through the base class, not by
            ' outside code. It reads only databaseVersion.Value and builds a new updater object on
            ' each call, so nothing is cached or shared between steps. One call gives one step: a
            ' database at 45 needs 141 updaters in turn, 45 to 46 up to 185 to 186, to reach 186.
            Select Case databaseVersion.Value

                ' Visual Basic runs only the first Case that matches and never falls through, and
                ' each branch returns at once, so one value yields one updater. If a number were
                ' listed twice, the later Case would never be reached. A database at 0 passes
                ' through all 186 steps to reach 186.
                Case 0
                    ' Class names carry both versions zero-padded to four digits, so
                    ' Version0000To0001Updater is the step for Value 0. The name is only a
                    ' convention; the versions actually recorded are the ones the class passes to
                    ' its base constructor, as Version0101To0102Updater does with 101 and 102.
                    Return New Updates.Version0000To0001Updater

                ' Dedicated updaters are created with a bare New and no arguments, so the version
                ' pair lives inside each class. This method does not check that the pair matches
                ' the Case value; that agreement has to be kept by hand for each step.
                Case 1
                    Return New Updates.Version0001To0002Updater

                Case 2
                    Return New Updates.Version0002To0003Updater

                Case 3
                    Return New Updates.Version0003To0004Updater

                Case 4
                    Return New Updates.Version0004To0005Updater

                Case 5
                    Return New Updates.Version0005To0006Updater

                Case 6
                    Return New Updates.Version0006To0007Updater

                Case 7
                    ' Versions 7, 11, 16 and 18 change no schema. SimpleVersionUpdater queues no
                    ' SQL and carries only the two numbers, which must be N and N+1 as here.
                    Return New Updates.SimpleVersionUpdater(7, 8)

                ' Case 8 goes back to one dedicated class per step after the argument-driven
                ' SimpleVersionUpdater of Case 7.
                Case 8
                    Return New Updates.Version0008To0009Updater

                Case 9
                    Return New Updates.Version0009To0010Updater

                Case 10
                    Return New Updates.Version0010To0011Updater

                Case 11
                    ' Same pattern as Case 7: the pair is written in this method, so the first
                    ' argument must equal the Case value, 11, and the second must be one more, 12.
                    Return New Updates.SimpleVersionUpdater(11, 12)

                Case 12
                    Return New Updates.Version0012To0013Updater

                Case 13
                    Return New Updates.Version0013To0014Updater

                Case 14
                    Return New Updates.Version0014To0015Updater

                Case 15
                    Return New Updates.Version0015To0016Updater

                Case 16
                    ' Arguments 16 and 17 mirror this Case value and its successor. Editing the
                    ' Case number without the arguments would leave them out of step.
                    Return New Updates.SimpleVersionUpdater(16, 17)

                Case 17
                    ' Although it sits between the schema-free steps at 16 and 18, this step has
                    ' its own class. Only four values in the whole chain use SimpleVersionUpdater.
                    Return New Updates.Version0017To0018Updater

                Case 18
                    ' This is the last SimpleVersionUpdater in the chain; every Case from 19
                    ' through 185 returns a dedicated class.
                    Return New Updates.SimpleVersionUpdater(18, 19)

                Case 19
                    Return New Updates.Version0019To0020Updater

                Case 20
                    Return New Updates.Version0020To0021Updater

                Case 21
                    Return New Updates.Version0021To0022Updater

                Case 22
                    Return New Updates.Version0022To0023Updater

                Case 23
                    Return New Updates.Version0023To0024Updater

                Case 24
                    Return New Updates.Version0024To0025Updater

                Case 25
                    Return New Updates.Version0025To0026Updater

                Case 26
                    Return New Updates.Version0026To0027Updater

                Case 27
                    Return New Updates.Version0027To0028Updater

                Case 28
                    Return New Updates.Version0028To0029Updater

                Case 29
                    Return New Updates.Version0029To0030Updater

                Case 30
                    Return New Updates.Version0030To0031Updater

                Case 31
                    Return New Updates.Version0031To0032Updater

                Case 32
                    Return New Updates.Version0032To0033Updater

                Case 33
                    Return New Updates.Version0033To0034Updater

                Case 34
                    Return New Updates.Version0034To0035Updater

                Case 35
                    Return New Updates.Version0035To0036Updater

                Case 36
                    Return New Updates.Version0036To0037Updater

                Case 37
                    Return New Updates.Version0037To0038Updater

                Case 38
                    Return New Updates.Version0038To0039Updater

                Case 39
                    Return New Updates.Version0039To0040Updater

                Case 40
                    ' Steps in this range are dedicated classes built the same way, so adding or
                    ' removing one means changing both this Select Case and the matching class in
                    ' the Updates namespace.
                    Return New Updates.Version0040To0041Updater

                Case 41
                    Return New Updates.Version0041To0042Updater

                Case 42
                    Return New Updates.Version0042To0043Updater

                Case 43
                    Return New Updates.Version0043To0044Updater

                Case 44
                    Return New Updates.Version0044To0045Updater

                Case 45
                    Return New Updates.Version0045To0046Updater

                Case 46
                    Return New Updates.Version0046To0047Updater

                Case 47
                    Return New Updates.Version0047To0048Updater

                Case 48
                    Return New Updates.Version0048To0049Updater

                Case 49
                    Return New Updates.Version0049To0050Updater

                Case 50
                    ' Each Case is chosen only by the version the database has when the method
                    ' runs. Changing the class returned for 50 therefore affects only databases
                    ' still at 50 or below; a database already at 60 is never given this step
                    ' again.
                    Return New Updates.Version0050To0051Updater

                Case 51
                    Return New Updates.Version0051To0052Updater

                Case 52
                    Return New Updates.Version0052To0053Updater

                Case 53
                    Return New Updates.Version0053To0054Updater

                Case 54
                    Return New Updates.Version0054To0055Updater

                Case 55
                    Return New Updates.Version0055To0056Updater

                Case 56
                    Return New Updates.Version0056To0057Updater

                Case 57
                    Return New Updates.Version0057To0058Updater

                Case 58
                    Return New Updates.Version0058To0059Updater

                Case 59
                    Return New Updates.Version0059To0060Updater

                Case 60
                    Return New Updates.Version0060To0061Updater

                Case 61
                    Return New Updates.Version0061To0062Updater

                Case 62
                    Return New Updates.Version0062To0063Updater

                Case 63
                    Return New Updates.Version0063To0064Updater

                Case 64
                    Return New Updates.Version0064To0065Updater

                Case 65
                    Return New Updates.Version0065To0066Updater

                Case 66
                    Return New Updates.Version0066To0067Updater

                Case 67
                    Return New Updates.Version0067To0068Updater

                Case 68
                    Return New Updates.Version0068To0069Updater

                Case 69
                    Return New Updates.Version0069To0070Updater

                Case 70
                    Return New Updates.Version0070To0071Updater

                Case 71
                    Return New Updates.Version0071To0072Updater

                Case 72
                    Return New Updates.Version0072To0073Updater

                Case 73
                    Return New Updates.Version0073To0074Updater

                Case 74
                    Return New Updates.Version0074To0075Updater

                Case 75
                    Return New Updates.Version0075To0076Updater

                Case 76
                    Return New Updates.Version0076To0077Updater

                Case 77
                    Return New Updates.Version0077To0078Updater

                Case 78
                    Return New Updates.Version0078To0079Updater

                Case 79
                    Return New Updates.Version0079To0080Updater

                Case 80
                    Return New Updates.Version0080To0081Updater

                Case 81
                    Return New Updates.Version0081To0082Updater

                Case 82
                    Return New Updates.Version0082To0083Updater

                Case 83
                    Return New Updates.Version0083To0084Updater

                Case 84
                    Return New Updates.Version0084To0085Updater

                Case 85
                    Return New Updates.Version0085To0086Updater

                Case 86
                    Return New Updates.Version0086To0087Updater

                Case 87
                    Return New Updates.Version0087To0088Updater

                Case 88
                    Return New Updates.Version0088To0089Updater

                Case 89
                    Return New Updates.Version0089To0090Updater

                Case 90
                    Return New Updates.Version0090To0091Updater

                Case 91
                    Return New Updates.Version0091To0092Updater

                Case 92
                    Return New Updates.Version0092To0093Updater

                Case 93
                    Return New Updates.Version0093To0094Updater

                Case 94
                    Return New Updates.Version0094To0095Updater

                Case 95
                    Return New Updates.Version0095To0096Updater

                Case 96
                    Return New Updates.Version0096To0097Updater

                Case 97
                    Return New Updates.Version0097To0098Updater

                Case 98
                    Return New Updates.Version0098To0099Updater

                Case 99
                    Return New Updates.Version0099To0100Updater

                ' Versions reach three digits here, and the four-digit padding keeps the names
                ' aligned: Version0100To0101Updater is the step for 100, just as
                ' Version0001To0002Updater is the step for 1.
                Case 100
                    Return New Updates.Version0100To0101Updater

                Case 101
                    ' This step adds the prior-year billing procedure. Its updater sets 101 and
                    ' 102 itself instead of taking them as arguments.
                    Return New Updates.Version0101To0102Updater

                Case 102
                    ' Each step moves the database one version, so anything that relies on
                    ' dbo.sp_ElementsAFacturerFindOld, created by the step from 101, belongs at
                    ' this Case or later. Placing it below 101 would run it before that procedure
                    ' exists.
                    Return New Updates.Version0102To0103Updater

                Case 103
                    Return New Updates.Version0103To0104Updater

                Case 104
                    Return New Updates.Version0104To0105Updater

                Case 105
                    Return New Updates.Version0105To0106Updater

                Case 106
                    Return New Updates.Version0106To0107Updater

                Case 107
                    Return New Updates.Version0107To0108Updater

                Case 108
                    Return New Updates.Version0108To0109Updater

                Case 109
                    Return New Updates.Version0109To0110Updater

                Case 110
                    Return New Updates.Version0110To0111Updater

                Case 111
                    Return New Updates.Version0111To0112Updater

                Case 112
                    Return New Updates.Version0112To0113Updater

                Case 113
                    Return New Updates.Version0113To0114Updater

                Case 114
                    Return New Updates.Version0114To0115Updater

                Case 115
                    Return New Updates.Version0115To0116Updater

                Case 116
                    Return New Updates.Version0116To0117Updater

                Case 117
                    Return New Updates.Version0117To0118Updater

                Case 118
                    Return New Updates.Version0118To0119Updater

                Case 119
                    Return New Updates.Version0119To0120Updater

                Case 120
                    ' Cases are kept in ascending order. The order does not change which Case
                    ' matches, since each value is distinct, but it makes a missing or repeated
                    ' number easy to spot when a step is added or removed.
                    Return New Updates.Version0120To0121Updater

                Case 121
                    Return New Updates.Version0121To0122Updater

                Case 122
                    Return New Updates.Version0122To0123Updater

                Case 123
                    Return New Updates.Version0123To0124Updater

                Case 124
                    Return New Updates.Version0124To0125Updater

                Case 125
                    Return New Updates.Version0125To0126Updater

                Case 126
                    Return New Updates.Version0126To0127Updater

                Case 127
                    Return New Updates.Version0127To0128Updater

                Case 128
                    Return New Updates.Version0128To0129Updater

                Case 129
                    Return New Updates.Version0129To0130Updater

                Case 130
                    Return New Updates.Version0130To0131Updater

                Case 131
                    Return New Updates.Version0131To0132Updater

                Case 132
                    Return New Updates.Version0132To0133Updater

                Case 133
                    Return New Updates.Version0133To0134Updater

                Case 134
                    Return New Updates.Version0134To0135Updater

                Case 135
                    Return New Updates.Version0135To0136Updater

                Case 136
                    Return New Updates.Version0136To0137Updater

                Case 137
                    Return New Updates.Version0137To0138Updater

                Case 138
                    Return New Updates.Version0138To0139Updater

                Case 139
                    Return New Updates.Version0139To0140Updater

                Case 140
                    Return New Updates.Version0140To0141Updater

                Case 141
                    Return New Updates.Version0141To0142Updater

                Case 142
                    Return New Updates.Version0142To0143Updater

                Case 143
                    Return New Updates.Version0143To0144Updater

                Case 144
                    Return New Updates.Version0144To0145Updater

                Case 145
                    Return New Updates.Version0145To0146Updater

                Case 146
                    Return New Updates.Version0146To0147Updater

                Case 147
                    Return New Updates.Version0147To0148Updater

                Case 148
                    Return New Updates.Version0148To0149Updater

                Case 149
                    Return New Updates.Version0149To0150Updater

                Case 150
                    ' A database at 150 receives Version0150To0151Updater here and needs 36 steps
                    ' in all to reach 186.
                    Return New Updates.Version0150To0151Updater

                Case 151
                    Return New Updates.Version0151To0152Updater

                Case 152
                    Return New Updates.Version0152To0153Updater

                Case 153
                    Return New Updates.Version0153To0154Updater

                Case 154
                    Return New Updates.Version0154To0155Updater

                Case 155
                    Return New Updates.Version0155To0156Updater

                Case 156
                    Return New Updates.Version0156To0157Updater

                Case 157
                    Return New Updates.Version0157To0158Updater

                Case 158
                    Return New Updates.Version0158To0159Updater

                Case 159
                    Return New Updates.Version0159To0160Updater

                Case 160
                    Return New Updates.Version0160To0161Updater

                Case 161
                    Return New Updates.Version0161To0162Updater

                Case 162
                    Return New Updates.Version0162To0163Updater

                Case 163
                    Return New Updates.Version0163To0164Updater

                Case 164
                    Return New Updates.Version0164To0165Updater

                Case 165
                    Return New Updates.Version0165To0166Updater

                Case 166
                    Return New Updates.Version0166To0167Updater

                Case 167
                    Return New Updates.Version0167To0168Updater

                Case 168
                    Return New Updates.Version0168To0169Updater

                Case 169
                    Return New Updates.Version0169To0170Updater

                Case 170
                    Return New Updates.Version0170To0171Updater

                Case 171
                    Return New Updates.Version0171To0172Updater

                Case 172
                    Return New Updates.Version0172To0173Updater

                Case 173
                    Return New Updates.Version0173To0174Updater

                Case 174
                    Return New Updates.Version0174To0175Updater

                Case 175
                    Return New Updates.Version0175To0176Updater

                Case 176
                    Return New Updates.Version0176To0177Updater

                Case 177
                    Return New Updates.Version0177To0178Updater

                Case 178
                    Return New Updates.Version0178To0179Updater

                Case 179
                    Return New Updates.Version0179To0180Updater

                Case 180
                    Return New Updates.Version0180To0181Updater

                Case 181
                    Return New Updates.Version0181To0182Updater

                Case 182
                    Return New Updates.Version0182To0183Updater

                Case 183
                    Return New Updates.Version0183To0184Updater

                Case 184
                    ' This is the second-to-last step; after it the database is at 185 and the
                    ' next call picks Case 185.
                    Return New Updates.Version0184To0185Updater

                ' This is the highest version that has a step. Once the database records 186,
                ' another call matches nothing and ends at the Throw after End Select.
                Case 185
                    ' Like the other dedicated updaters, this class sets its own pair of versions,
                    ' which must be 185 and 186 for the chain to end at 186 without a gap.
                    Return New Updates.Version0185To0186Updater
            End Select

            ' Reached only when no Case matched; the message reports the version that has no
            ' script.
            Throw New InvalidOperationException("Le script de mise à jour de la base 'INTER_SERVICES' depuis la version {0} n'est pas pris en charge.".ToFormatInvariant(databaseVersion.Value))
        End Function
    End Class
End Namespace
