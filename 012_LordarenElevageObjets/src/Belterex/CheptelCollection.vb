' Loads collections of Cheptel entities from SQL Server stored procedures, with one procedure for
' each kind of search. The public overloads only fill in defaults and forward to one private
' loader per search: Nothing for the handler, and NONE or Nothing for optional filters. Each
' loader checks its year argument where it has one, creates a BelterexDataWorker and an empty
' collection, and connects the processing events. It then turns its arguments into SqlParameters
' and runs the procedure through GetDataTable. The table may be cut to maxRecords, is poured into
' the collection with Fill, and the events are disconnected; a Nothing table gives a Nothing
' result instead of an empty collection.
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Microsoft.Data.SqlClient
Imports GallaTor.Extensions

Namespace Belterex

	''' <summary>
	''' The class is not inheritable and its constructors are private, so outside code gets
	''' instances only through the shared NewInstance and Load factories below.
	''' </summary>
	<Serializable()>
	Public NotInheritable Class CheptelCollection
      Inherits BaseDataEntityCollection(Of Cheptel)

#Region "Constructeurs"
#If NET_LOCAL <> "True" Then
      ''' <summary>
      ''' Constructeur nécessaire pour la sérialisation
      ''' </summary>
      Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)

         MyBase.New(info, context)
      End Sub
      ''' <summary>
      ''' This method and the serialization constructor are compiled only when the NET_LOCAL
      ''' constant is not "True". Both just defer to the base collection, so this class adds no
      ''' serialized state of its own.
      ''' </summary>
      <System.Security.SecurityCritical()>
      Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
         MyBase.GetObjectData(info, context)
      End Sub
#End If
      ''' <summary>
      ''' This constructor is private so that outside code must go through NewInstance. Every loader
      ''' below starts from that empty instance.
      ''' </summary>
      Private Sub New()
         MyBase.New()
      End Sub
		''' <summary>
		''' Returns a new, empty collection, which each loader then fills from a DataTable.
		''' </summary>
		Public Shared Function NewInstance() As CheptelCollection

			Return New CheptelCollection()

		End Function
      ''' <summary>
      ''' Builds a collection from an in-memory sequence instead of a database query, handing the
      ''' items to the base InitializeCollection.
      ''' </summary>
      Public Shared Function NewInstance(queryResult As IEnumerable(Of Cheptel)) As CheptelCollection
         Dim o As CheptelCollection = CheptelCollection.NewInstance()
         o.InitializeCollection(queryResult)
         Return o
      End Function
#End Region

#Region "Modèles de LoadFromXXX"

      ''' <summary>
      ''' Shadows hides every base-class member named Load, so calls made through CheptelCollection
      ''' reach only these two overloads. The year is required: LoadCotisLB throws
      ''' ArgumentNullException for Nothing before any database work starts.
      ''' </summary>
      Public Shared Shadows Function Load(anCotisationLivreBovins As Annee) As CheptelCollection
         Return LoadCotisLB(anCotisationLivreBovins, Nothing)
      End Function

		''' <summary>
		''' The handler is passed on both to the event connection and to GetDataTable. The
		''' one-argument overload above passes Nothing in its place.
		''' </summary>
		Public Shared Shadows Function Load(anCotisationLivreBovins As Annee, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return LoadCotisLB(anCotisationLivreBovins, handler)
      End Function

      ''' <summary>
      ''' Overloads without a species or Bellemex choice pass Nothing and TriState.NONE. This sends
      ''' the match-all production pattern and switches both Bellemex tests off.
      ''' </summary>
      Public Shared Function LoadActifs(dept As Departement) As CheptelCollection
         Return LoadActifsDeptEspBellemex(dept, Nothing, TriState.NONE, TriState.NONE, Nothing)
      End Function

      Public Shared Function LoadActifs(dept As Departement, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return LoadActifsDeptEspBellemex(dept, Nothing, TriState.NONE, TriState.NONE, handler)
      End Function

      ''' <summary>
      ''' Giving a species narrows the production pattern to values that contain its ValParam, while
      ''' both Bellemex tests stay off.
      ''' </summary>
      Public Shared Function LoadActifs(dept As Departement, espece As RefSigDivers) As CheptelCollection
         Return LoadActifsDeptEspBellemex(dept, espece, TriState.NONE, TriState.NONE, Nothing)
      End Function

      Public Shared Function LoadActifs(dept As Departement, espece As RefSigDivers, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return LoadActifsDeptEspBellemex(dept, espece, TriState.NONE, TriState.NONE, handler)
      End Function

      ''' <summary>
      ''' TriState.TRUE asks for cheptels attached to, or active in, Bellemex, and FALSE asks for
      ''' those that are not. NONE applies no test. The exact bit mapping is in
      ''' LoadActifsDeptEspBellemex.
      ''' </summary>
      Public Shared Function LoadActifs(dept As Departement, espece As RefSigDivers, estRattacheBellemex As TriState, estActifBellemex As TriState) As CheptelCollection
         Return LoadActifsDeptEspBellemex(dept, espece, estRattacheBellemex, estActifBellemex, Nothing)
      End Function

      Public Shared Function LoadActifs(dept As Departement, espece As RefSigDivers, estRattacheBellemex As TriState, estActifBellemex As TriState, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return LoadActifsDeptEspBellemex(dept, espece, estRattacheBellemex, estActifBellemex, handler)
      End Function

      ''' <summary>
      ''' Uses the same department and species patterns as LoadActifs, but calls the raw-list
      ''' procedure, which takes no Bellemex parameters.
      ''' </summary>
      Public Shared Function LoadActifsBrut(dept As Departement) As CheptelCollection
         Return LoadActifsDeptEspBrut(dept, Nothing, Nothing)
      End Function

      Public Shared Function LoadActifsBrut(dept As Departement, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return LoadActifsDeptEspBrut(dept, Nothing, handler)
      End Function

      Public Shared Function LoadActifsBrut(dept As Departement, espece As RefSigDivers) As CheptelCollection
         Return LoadActifsDeptEspBrut(dept, espece, Nothing)
      End Function

      Public Shared Function LoadActifsBrut(dept As Departement, espece As RefSigDivers, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return LoadActifsDeptEspBrut(dept, espece, handler)
      End Function

      ''' <summary>
      ''' The adherent flags come in the order Cpl, Cpv, Hcp, Cplv. Each nullable filter
      ''' (isAvecBovins, isCheptelCpb, isAvecStockN98) is skipped when it is Nothing. A maxRecords
      ''' of zero or less returns every row.
      ''' </summary>
      Public Shared Shadows Function LoadForCheptelBovin(maxRecords As Integer, idEdition As Integer, dept As Departement, an As Annee,
                                                         bSearchMasse As Boolean, bSearchPonct As Boolean,
                                                         bAdhCpl As Boolean, bAdhCpv As Boolean, bAdhHcp As Boolean, bAdhCplv As Boolean,
                                                         isAvecBovins As Boolean?, isCheptelCpb As Boolean?, bTestMaxDateSortie As Boolean,
                                                         ByVal dtMaxDateSortie As Date?, ByVal isAvecStockN98 As Boolean?) As CheptelCollection
         Return LoadCheptelBovin(maxRecords, idEdition, dept, an,
                                 bSearchMasse, bSearchPonct,
                                 bAdhCpl, bAdhCpv, bAdhHcp, bAdhCplv,
                                 isAvecBovins, isCheptelCpb, bTestMaxDateSortie,
                                 dtMaxDateSortie, isAvecStockN98, Nothing)
      End Function

      Public Shared Shadows Function LoadForCheptelBovin(maxRecords As Integer, idEdition As Integer, dept As Departement, an As Annee,
                                                         bSearchMasse As Boolean, bSearchPonct As Boolean,
                                                         bAdhCpl As Boolean, bAdhCpv As Boolean, bAdhHcp As Boolean, bAdhCplv As Boolean,
                                                         isAvecBovins As Boolean?, isCheptelCpb As Boolean?, bTestMaxDateSortie As Boolean,
                                                         ByVal dtMaxDateSortie As Date?, ByVal isAvecStockN98 As Boolean?,
                                                         handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return LoadCheptelBovin(maxRecords, idEdition, dept, an,
                                 bSearchMasse, bSearchPonct,
                                 bAdhCpl, bAdhCpv, bAdhHcp, bAdhCplv,
                                 isAvecBovins, isCheptelCpb, bTestMaxDateSortie,
                                 dtMaxDateSortie, isAvecStockN98, handler)
      End Function

      ''' <summary>
      ''' The adherent flags come here in the order Hcp, Cpl, Cpv, Cplv, unlike LoadForCheptelBovin
      ''' and LoadForEcbListeTaureauxSaillie, which start with Cpl. Callers passing positional
      ''' arguments must follow each signature's own order. No year is taken.
      ''' </summary>
      Public Shared Shadows Function LoadForBonCommandeBovinPretabule(maxRecords As Integer, departement As Departement,
                                                         estAdherantHcp As Boolean, estAdherantCpl As Boolean,
                                                         estAdherantCpv As Boolean, estAdherantCplv As Boolean) As CheptelCollection
         Return LoadBonCommandeBovinPretabule(maxRecords, departement, estAdherantHcp, estAdherantCpl, estAdherantCpv, estAdherantCplv, Nothing)
      End Function

      Public Shared Shadows Function LoadForBonCommandeBovinPretabule(maxRecords As Integer, departement As Departement,
                                                         estAdherantHcp As Boolean, estAdherantCpl As Boolean,
                                                         estAdherantCpv As Boolean, estAdherantCplv As Boolean,
                                                         handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return LoadBonCommandeBovinPretabule(maxRecords, departement, estAdherantHcp, estAdherantCpl, estAdherantCpv, estAdherantCplv, handler)
      End Function

      ''' <summary>
      ''' idEdition and dtMaxDernierEnvoi are always sent. A descendant-count range (Cpb or Ipg) is
      ''' applied only when both its minimum and its maximum are given. The other nullable filters
      ''' are skipped when they are Nothing.
      ''' </summary>
      Public Shared Shadows Function LoadForEcbListeTaureauxSaillie(maxRecords As Integer, idEdition As Integer, dtMaxDernierEnvoi As DateTime, departement As Departement,
                                                                    estAdherantCpl As Boolean, estAdherantCpv As Boolean, estAdherantHcp As Boolean, estAdherantCplv As Boolean,
                                                                    isCheptelCpb As Boolean?, ageMinimumMois As Integer?,
                                                                    nbMinDescendantsCpb As Integer?, nbMaxDescendantsCpb As Integer?,
                                                                    nbMinDescendantsIpg As Integer?, nbMaxDescendantsIpg As Integer?,
                                                                    isAvecRefGen As Boolean?) As CheptelCollection
         Return LoadEcbListeTaureauxSaillie(maxRecords, idEdition, dtMaxDernierEnvoi, departement, estAdherantCpl, estAdherantCpv, estAdherantHcp, estAdherantCplv,
                                      isCheptelCpb, ageMinimumMois, nbMinDescendantsCpb, nbMaxDescendantsCpb, nbMinDescendantsIpg, nbMaxDescendantsIpg, isAvecRefGen, Nothing)
      End Function

      Public Shared Shadows Function LoadForEcbListeTaureauxSaillie(maxRecords As Integer, idEdition As Integer, dtMaxDernierEnvoi As DateTime, departement As Departement,
                                                                    estAdherantCpl As Boolean, estAdherantCpv As Boolean, estAdherantHcp As Boolean, estAdherantCplv As Boolean,
                                                                    isCheptelCpb As Boolean?, ageMinimumMois As Integer?,
                                                                    nbMinDescendantsCpb As Integer?, nbMaxDescendantsCpb As Integer?,
                                                                    nbMinDescendantsIpg As Integer?, nbMaxDescendantsIpg As Integer?,
                                                                    isAvecRefGen As Boolean?,
                                                                    handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return LoadEcbListeTaureauxSaillie(maxRecords, idEdition, dtMaxDernierEnvoi, departement, estAdherantCpl, estAdherantCpv, estAdherantHcp, estAdherantCplv,
                                      isCheptelCpb, ageMinimumMois, nbMinDescendantsCpb, nbMaxDescendantsCpb, nbMinDescendantsIpg, nbMaxDescendantsIpg, isAvecRefGen, handler)
      End Function

      

      ''' <summary>
      ''' Recherche de cheptel OC pour la création de l'ALE (par la fonctionnalité Edition en masse)
      ''' </summary>
      Public Shared Shadows Function LoadForCheptelOC(ByVal maxRecords As Int32, ByVal codeModele As Integer,
                           ByVal departement As Departement, ByVal annee As Annee, ByVal bSearchMasse As Boolean, ByVal bSearchPonct As Boolean) As CheptelCollection
         ' Leaves the I1-without-I2 filter off, yet still sends DateTime.Now for both bounds of
         ' its window, because InternalLoadForCheptelOC sets those parameters on every call.
         Return InternalLoadForCheptelOC(maxRecords, codeModele, departement, annee, bSearchMasse, bSearchPonct, False, DateTime.Now, DateTime.Now, Nothing)
      End Function

      ''' <summary>
      ''' Recherche de cheptel OC pour la création de l'ALE (par la fonctionnalité Edition en masse)
      ''' </summary>
      Public Shared Shadows Function LoadForCheptelOC(ByVal maxRecords As Int32, ByVal codeModele As Integer,
                           ByVal departement As Departement, ByVal annee As Annee, ByVal bSearchMasse As Boolean, ByVal bSearchPonct As Boolean,
                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return InternalLoadForCheptelOC(maxRecords, codeModele, departement, annee, bSearchMasse, bSearchPonct, False, DateTime.Now, DateTime.Now, handler)
      End Function

      ''' <summary>
      ''' Recherche de cheptel OC pour la création de l'ALE (par la fonctionnalité Edition en masse)
      ''' </summary>
      Public Shared Shadows Function LoadForCheptelOC(ByVal maxRecords As Int32, ByVal codeModele As Integer,
                           ByVal departement As Departement, ByVal annee As Annee, ByVal bSearchMasse As Boolean, ByVal bSearchPonct As Boolean,
                           ByVal bOnlyI1SansI2 As Boolean, ByVal dtDebRechI2 As DateTime, ByVal dtFinRechI2 As DateTime) As CheptelCollection
         ' Here the caller chooses whether to restrict the search to the I1-without-I2 case and
         ' gives the window sent as DtDebVerifI1SansI2 and DtFinVerifI1SansI2.
         Return InternalLoadForCheptelOC(maxRecords, codeModele, departement, annee, bSearchMasse, bSearchPonct, bOnlyI1SansI2, dtDebRechI2, dtFinRechI2, Nothing)
      End Function

      ''' <summary>
      ''' Recherche de cheptel OC pour la création de l'ALE (par la fonctionnalité Edition en masse)
      ''' </summary>
      Public Shared Shadows Function LoadForCheptelOC(ByVal maxRecords As Int32, ByVal codeModele As Integer,
                           ByVal departement As Departement, ByVal annee As Annee, ByVal bSearchMasse As Boolean, ByVal bSearchPonct As Boolean,
                           ByVal bOnlyI1SansI2 As Boolean, ByVal dtDebRechI2 As DateTime, ByVal dtFinRechI2 As DateTime,
                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return InternalLoadForCheptelOC(maxRecords, codeModele, departement, annee, bSearchMasse, bSearchPonct, bOnlyI1SansI2, dtDebRechI2, dtFinRechI2, handler)
      End Function

      ''' <summary>
      ''' InternalLoadCheptelPorcin widens codeModele 2902 to the range 2901–2902. Any other value
      ''' is searched on its own.
      ''' </summary>
      Public Shared Shadows Function LoadForCheptelPorcin(ByVal maxRecords As Int32, codeModele As Integer,
                           departement As Departement, annee As Annee, bSearchMasse As Boolean, bSearchPonct As Boolean) As CheptelCollection
         Return InternalLoadCheptelPorcin(maxRecords, codeModele, departement, annee, bSearchMasse, bSearchPonct, Nothing)
      End Function

      Public Shared Shadows Function LoadForCheptelPorcin(ByVal maxRecords As Int32, codeModele As Integer,
                           departement As Departement, annee As Annee, bSearchMasse As Boolean, bSearchPonct As Boolean,
                           handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Return InternalLoadCheptelPorcin(maxRecords, codeModele, departement, annee, bSearchMasse, bSearchPonct, handler)
      End Function

#End Region

#Region "Implémentations de LoadFromXXX"

      ''' <summary>
      ''' Loads from belterex.sp_getcol_EDI_ForCotisation for one calendar year. No row limit
      ''' applies, so every returned row goes into the collection.
      ''' </summary>
      Private Shared Function LoadCotisLB(anCotisationLivreBovins As Annee, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         ' The year is checked before the worker is created, so a missing year fails before any
         ' worker or event connection exists.
         If (anCotisationLivreBovins Is Nothing) Then
            Throw New ArgumentNullException("anCotisationLivreBovins")
         End If
         ' Events are connected before the query and disconnected only after Fill, so the
         ' connection brackets both the query and the fill.
         Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance()
         Dim objColl As CheptelCollection = CheptelCollection.NewInstance()
         ConnectDataProcessingEvents(objColl, dao, handler)

         ' DonneJour(1, 1) and DonneJour(12, 31) bound the period to the whole calendar year of
         ' the argument, from 1 January to 31 December.
         Dim dtbl As DataTable = dao.GetDataTable(handler,
                                                  CommandType.StoredProcedure,
                                                  "belterex.sp_getcol_EDI_ForCotisation",
                                                  New SqlParameter("@DtDebPer", anCotisationLivreBovins.DonneJour(1, 1)),
                                                  New SqlParameter("@DtFinPer", anCotisationLivreBovins.DonneJour(12, 31))
                                                  )

         ' A Nothing table is passed on as a Nothing result, not as an empty collection. Callers
         ' must therefore test for Nothing as well as for zero items.
         If (dtbl Is Nothing) Then
            objColl = Nothing
         Else
            ' The whole table is filled with no row limit, unlike the edition searches further
            ' down, which take maxRecords.
            objColl.Fill(True, dtbl)
         End If
         DisconnectDataProcessingEvents(objColl, dao, handler)

         Return objColl
      End Function

      ''' <summary>
      ''' Builds the department and production patterns and the two Bellemex test/value pairs, then
      ''' calls belterex.sp_getcol_Cheptels_Actifs. Nothing here limits the row count.
      ''' </summary>
      Private Shared Function LoadActifsDeptEspBellemex(ByVal dept As Departement, espece As RefSigDivers,
                           estRattacheBellemex As TriState, estActifBellemex As TriState, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Dim strDept As String = Nothing

         ' The department is sent as a prefix pattern: DalteRio gives "67%", Haut-Rhin "68%", the
         ' 67/68 grouping "6%", and any other value the bare "%". "6%" matches every code starting
         ' with 6, not only 67 and 68.
         If (dept = Departement.DEPT_DALTERIO) THEN
            strDept = "67%"
         ElseIf (dept = Departement.DEPT_HAUT_RHIN) THEN
            strDept = "68%"
         ElseIf (dept = Departement.DEPT_META_67_68) THEN
            strDept = "6%"
         Else
            strDept = "%"
         End If

         ' With no species the pattern is the bare "%". With a species, its ValParam is wrapped in
         ' wildcards: a ValParam of AB gives "%AB%", which matches AB anywhere in the production
         ' text, not only at the start.
         Dim strProd As String = "%"
         If (espece IsNot Nothing) Then
            strProd = "%{0}%".ToFormatInvariant(espece.ValParam)
         End If

         ' Both flags start as False, because VB initialises Booleans that way. A TriState value
         ' outside the three branches below therefore behaves like NONE.
         Dim bTestRattachementBellemex As Boolean
         Dim bEstRattachementBellemex As Boolean
         ' The mapping works as follows: NONE gives (test False, value False), TRUE gives (True,
         ' True) and FALSE gives (True, False). The value flag is never True while the test flag
         ' is False.
         If (estRattacheBellemex = TriState.NONE) Then
            bTestRattachementBellemex = False
            bEstRattachementBellemex = False
         ElseIf (estRattacheBellemex = TriState.TRUE) Then 'cheptels rattachés à Bellemex
            bTestRattachementBellemex = True
            bEstRattachementBellemex = True
         ElseIf (estRattacheBellemex = TriState.FALSE) Then 'uniquement les cheptels non rattachés
            bTestRattachementBellemex = True
            bEstRattachementBellemex = False
         End If

         Dim bTestActifBellemex As Boolean
         Dim bEstActifBellemex As Boolean
         ' Bellemex activity uses the same mapping. This pair is built independently of the
         ' attachment pair, so each can be on or off alone.
         If (estActifBellemex = TriState.NONE) Then
            bTestActifBellemex = False
            bEstActifBellemex = False
         ElseIf (estActifBellemex = TriState.TRUE) Then 'cheptels actifs dans Bellemex
            bTestActifBellemex = True
            bEstActifBellemex = True
         ElseIf (estActifBellemex = TriState.FALSE) Then 'uniquement les cheptels non actifs dans Bellemex
            bTestActifBellemex = True
            bEstActifBellemex = False
         End If

         Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance()
         Dim objColl As CheptelCollection = CheptelCollection.NewInstance()
         ConnectDataProcessingEvents(objColl, dao, handler)

         ' Sends the department and production patterns plus both Bellemex pairs as named
         ' parameters of the stored procedure.
         Dim dtbl As DataTable = dao.GetDataTable(handler,
                                                  CommandType.StoredProcedure,
                                                  "belterex.sp_getcol_Cheptels_Actifs",
                                                  New SqlParameter("@Departement", strDept),
                                                  New SqlParameter("@Production", strProd),
                                                  New SqlParameter("@bTestRattachementBellemex", bTestRattachementBellemex),
                                                  New SqlParameter("@bEstRattachementBellemex", bEstRattachementBellemex),
                                                  New SqlParameter("@bTestActifBellemex", bTestActifBellemex),
                                                  New SqlParameter("@bEstActifBellemex", bEstActifBellemex)
                                                  )

         ' The same Nothing-table rule applies as in LoadCotisLB.
         If (dtbl Is Nothing) Then
            objColl = Nothing
         Else
            objColl.Fill(True, dtbl)
         End If
         DisconnectDataProcessingEvents(objColl, dao, handler)

         Return objColl
      End Function

      ''' <summary>
      ''' Uses the same department and species patterns as LoadActifsDeptEspBellemex, built here by
      ''' a separate copy of the mapping. Each loader in this class repeats the department mapping,
      ''' so changing one leaves the others as they were.
      ''' </summary>
      Private Shared Function LoadActifsDeptEspBrut(ByVal dept As Departement, espece As RefSigDivers, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance()
         Dim objColl As CheptelCollection = CheptelCollection.NewInstance()
         Dim strDept As String = Nothing

         If (dept = Departement.DEPT_DALTERIO) THEN
            strDept = "67%"
         ElseIf (dept = Departement.DEPT_HAUT_RHIN) THEN
            strDept = "68%"
         ElseIf (dept = Departement.DEPT_META_67_68) THEN
            strDept = "6%"
         Else
            strDept = "%"
         End If

         Dim strProd As String = "%"
         If (espece IsNot Nothing) Then
            strProd = "%{0}%".ToFormatInvariant(espece.ValParam)
         End If

         ConnectDataProcessingEvents(objColl, dao, handler)

         Dim dtbl As DataTable = dao.GetDataTable(handler,
                                                  CommandType.StoredProcedure,
                                                  "belterex.sp_getcol_Cheptels_Actifs_Brut",
                                                  New SqlParameter("@Departement", strDept),
                                                  New SqlParameter("@Production", strProd)
                                                  )
         If (dtbl Is Nothing) Then
            objColl = Nothing
         Else
            ' Every returned row is filled in, because the raw search takes no maxRecords.
            objColl.Fill(True, dtbl)
         End If
         DisconnectDataProcessingEvents(objColl, dao, handler)

         Return objColl : End Function

      ''' <summary>
      ''' Searches ede.sp_cherche_edit_masse_bovin for one edition model and one year. Every
      ''' argument becomes a typed SqlParameter, and each nullable filter is sent as a test bit plus
      ''' a value. The result is cut to maxRecords rows when that number is positive.
      ''' </summary>
      Private Shared Function LoadCheptelBovin(maxRecords As Integer, idEdition As Integer, dept As Departement, an As Annee,
                                               bSearchMasse As Boolean, bSearchPonct As Boolean,
                                               bAdhCpl As Boolean, bAdhCpv As Boolean, bAdhHcp As Boolean, bAdhCplv As Boolean,
                                               isAvecBovins As Boolean?, isCheptelCpb As Boolean?, bTestMaxDateSortie As Boolean,
                                               ByVal dtMaxDateSortie As Date?, ByVal isAvecStockN98 As Boolean?,
                                               handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         ' The year is dereferenced for Notation2Chiffres below, so Nothing is rejected up front
         ' with ArgumentNullException.
         If (an Is Nothing) Then
            Throw New ArgumentNullException("an")
         End If
         Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance()
         Dim objColl As CheptelCollection = CheptelCollection.NewInstance()
         ConnectDataProcessingEvents(objColl, dao, handler)

         ' The start and end of the edition range both receive idEdition, so this search always
         ' covers exactly one model. InternalLoadForCheptelOC, by contrast, can widen the range.
         Dim sqlparam_idEditDeb As New SqlParameter("idEditDeb", SqlDbType.Int)
         Dim sqlparam_idEditFin As New SqlParameter("idEditFin", SqlDbType.Int)
         ' Three characters are enough for the longest pattern sent, "67%" or "68%".
         Dim sqlparam_Departement As New SqlParameter("Departement", SqlDbType.VarChar, 3)
         Dim sqlparam_SearchMasse As New SqlParameter("SearchMasse", SqlDbType.Bit)
         Dim sqlparam_SearchPonct As New SqlParameter("SearchPonct", SqlDbType.Bit)
         ' CdAnnee is a two-character code taken from Annee.Notation2Chiffres.
         Dim sqlparam_CdAnnee As New SqlParameter("CdAnnee", SqlDbType.Char, 2)
         Dim sqlparam_AdhCL As New SqlParameter("AdhCL", SqlDbType.Bit)
         Dim sqlparam_AdhCCBV As New SqlParameter("AdhCCBV", SqlDbType.Bit)
         Dim sqlparam_AdhHCP As New SqlParameter("AdhHCP", SqlDbType.Bit)
         Dim sqlparam_AdhCLCCBV As New SqlParameter("AdhCLCCBV", SqlDbType.Bit)
         Dim sqlparam_TestAvecBovin As New SqlParameter("@bTestAvecBovins", SqlDbType.Bit)
         Dim sqlparam_AvecBovin As New SqlParameter("@bAvecBovins", SqlDbType.Bit)
         Dim sqlparam_TestCheptelCPB As New SqlParameter("bTestCheptelCPB", SqlDbType.Bit)
         Dim sqlparam_CheptelCPB As New SqlParameter("CheptelCPB", SqlDbType.Bit)
         Dim sqlparam_TestMaxDtSortie As New SqlParameter("@bTestMaxDtSortie", SqlDbType.Bit)
         Dim sqlparam_MaxDtSortie As New SqlParameter("@MaxDtSortie", SqlDbType.DateTime)
         Dim sqlparam_TestAvecStockN98 As New SqlParameter("@bTestAvecStockN98", SqlDbType.Bit)
         Dim sqlparam_AvecStockN98 As New SqlParameter("@bAvecStockN98", SqlDbType.Bit)
         sqlparam_idEditDeb.Value = idEdition
         sqlparam_idEditFin.Value = idEdition
         If (dept = Departement.DEPT_DALTERIO) Then
            sqlparam_Departement.Value = "67%"
         ElseIf (dept = Departement.DEPT_HAUT_RHIN) Then
            sqlparam_Departement.Value = "68%"
         ElseIf (dept = Departement.DEPT_META_67_68) Then
            sqlparam_Departement.Value = "6%"
         Else
            sqlparam_Departement.Value = "%"
         End If
         ' SearchMasse and SearchPonct are passed through as separate bits. Nothing here makes
         ' them exclusive, so both, one or neither may be True.
         sqlparam_SearchMasse.Value = bSearchMasse
         sqlparam_SearchPonct.Value = bSearchPonct
         sqlparam_CdAnnee.Value = an.Notation2Chiffres
         ' Parameter names do not follow the argument names: bAdhCpl goes to AdhCL, bAdhCpv to
         ' AdhCCBV, bAdhHcp to AdhHCP and bAdhCplv to AdhCLCCBV.
         sqlparam_AdhCL.Value = bAdhCpl
         sqlparam_AdhCCBV.Value = bAdhCpv
         sqlparam_AdhHCP.Value = bAdhHcp
         sqlparam_AdhCLCCBV.Value = bAdhCplv

         ' A nullable filter becomes two bits. If it has a value, the test bit is True and the
         ' value is sent as given; if it is Nothing, both bits are False. For example,
         ' isAvecBovins = False gives (True, False), while Nothing gives (False, False).
         If isAvecBovins.HasValue Then
            sqlparam_TestAvecBovin.Value = True
            sqlparam_AvecBovin.Value = isAvecBovins.Value
         Else
            sqlparam_TestAvecBovin.Value = False
            sqlparam_AvecBovin.Value = False
         End If
         If isCheptelCpb.HasValue Then
            sqlparam_TestCheptelCPB.Value = True
            sqlparam_CheptelCPB.Value = isCheptelCpb.Value
         Else
            sqlparam_TestCheptelCPB.Value = False
            sqlparam_CheptelCPB.Value = False
         End If
         ' The date test flag is taken from bTestMaxDateSortie as given, not from
         ' dtMaxDateSortie.HasValue. A missing date is sent as DBNull, and the flag and the date
         ' are set independently.
         sqlparam_TestMaxDtSortie.Value = bTestMaxDateSortie
         ' CObj makes both branches Object, so the If operator can return either a Date or
         ' DBNull.Value.
         sqlparam_MaxDtSortie.Value = If(dtMaxDateSortie.HasValue, CObj(dtMaxDateSortie.GetValueOrDefault()), DBNull.Value)

         ' The stock N98 filter uses the same two-bit pattern, and only isAvecStockN98.HasValue
         ' decides whether it is tested.
         If isAvecStockN98.HasValue Then
            sqlparam_TestAvecStockN98.Value = True
            sqlparam_AvecStockN98.Value = isAvecStockN98.Value
         Else
            sqlparam_TestAvecStockN98.Value = False
            sqlparam_AvecStockN98.Value = False
         End If

         Dim dtbl As DataTable = dao.GetDataTable(handler,
                                                  CommandType.StoredProcedure,
                                                  "ede.sp_cherche_edit_masse_bovin",
                                                  {sqlparam_idEditDeb,
                                                  sqlparam_idEditFin,
                                                  sqlparam_Departement,
                                                  sqlparam_SearchMasse,
                                                  sqlparam_SearchPonct,
                                                  sqlparam_CdAnnee,
                                                  sqlparam_AdhCL,
                                                  sqlparam_AdhCCBV,
                                                  sqlparam_AdhHCP,
                                                  sqlparam_AdhCLCCBV,
                                                  sqlparam_TestAvecBovin,
                                                  sqlparam_AvecBovin,
                                                  sqlparam_TestCheptelCPB,
                                                  sqlparam_CheptelCPB,
                                                  sqlparam_TestMaxDtSortie,
                                                  sqlparam_MaxDtSortie,
                                                  sqlparam_TestAvecStockN98,
                                                  sqlparam_AvecStockN98}
                                                  )
         ' The same Nothing-table rule applies as in LoadCotisLB, and the row cut below runs only
         ' on a real table.
         If (dtbl Is Nothing) Then
            objColl = Nothing
         Else
            ' A positive maxRecords drops rows from the end until the count equals it, keeping the
            ' first rows in the order the procedure returned them. For example, 250 rows with
            ' maxRecords 100 lose the last 150. Zero or a negative value keeps all rows, and a
            ' table already at or under the limit is left alone.
            If (maxRecords > 0) Then
               While (dtbl.Rows.Count > maxRecords)
                  dtbl.Rows.RemoveAt(dtbl.Rows.Count - 1)
               End While
            End If
            objColl.Fill(True, dtbl)
         End If
         DisconnectDataProcessingEvents(objColl, dao, handler)

         Return objColl : End Function

      ''' <summary>
      ''' Searches ede.sp_cherche_edit_masse_bon_commande_bovin_pretabule by department and the four
      ''' adherent flags. No year or edition model is involved, so nothing is validated before the
      ''' worker is created.
      ''' </summary>
      Private Shared Function LoadBonCommandeBovinPretabule(maxRecords As Integer, dept As Departement,
                                                            estAdherantHcp As Boolean, estAdherantCpl As Boolean,
                                                            estAdherantCpv As Boolean, estAdherantCplv As Boolean,
                                                            handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance()
         Dim objColl As CheptelCollection = CheptelCollection.NewInstance()
         ConnectDataProcessingEvents(objColl, dao, handler)

         ' The parameter names here (AdhCPL, AdhCPV, AdhCPLV) differ from the AdhCL, AdhCCBV and
         ' AdhCLCCBV names sent by the other bovine searches.
         Dim param_Departement As New SqlParameter("Departement", SqlDbType.VarChar, 3)
         Dim param_AdhHCP As New SqlParameter("AdhHCP", SqlDbType.Bit)
         Dim param_AdhCPL As New SqlParameter("AdhCPL", SqlDbType.Bit)
         Dim param_AdhCPV As New SqlParameter("AdhCPV", SqlDbType.Bit)
         Dim param_AdhCPLV As New SqlParameter("AdhCPLV", SqlDbType.Bit)

         Dim param_TauxLimite As New SqlParameter("TauxLimite", SqlDbType.Int)
         If dept = Departement.DEPT_DALTERIO Then
            param_Departement.Value = "67%"
         ElseIf dept = Departement.DEPT_HAUT_RHIN Then
            param_Departement.Value = "68%"
         ElseIf dept = Departement.DEPT_META_67_68 Then
            param_Departement.Value = "6%"
         Else
            param_Departement.Value = "%"
         End If
         param_AdhHCP.Value = estAdherantHcp
         param_AdhCPL.Value = estAdherantCpl
         param_AdhCPV.Value = estAdherantCpv
         param_AdhCPLV.Value = estAdherantCplv
         ' TauxLimite is always 30, and callers have no way to change it.
         param_TauxLimite.Value = 30

         Dim dtbl As DataTable = dao.GetDataTable(handler,
                                                  CommandType.StoredProcedure,
                                                  "ede.sp_cherche_edit_masse_bon_commande_bovin_pretabule",
                                                  {param_Departement, param_AdhHCP, param_AdhCPL, param_AdhCPV, param_AdhCPLV, param_TauxLimite}
                                                  )
         If (dtbl Is Nothing) Then
            objColl = Nothing
         Else
            ' The row cut is the same as in LoadCheptelBovin, so the first maxRecords rows
            ' survive.
            If (maxRecords > 0) Then
               While (dtbl.Rows.Count > maxRecords)
                  dtbl.Rows.RemoveAt(dtbl.Rows.Count - 1)
               End While
            End If
            objColl.Fill(True, dtbl)
         End If
         DisconnectDataProcessingEvents(objColl, dao, handler)

         Return objColl : End Function

      ''' <summary>
      ''' Searches ede.sp_cherche_edit_masse_liste_taureaux_adn with the edition code, a latest-send
      ''' date, the department, the adherent flags and five optional filters. Each optional filter
      ''' is sent as a test bit plus its value or values. Unlike the other edition searches, no
      ''' Annee is taken and no argument is checked for Nothing.
      ''' </summary>
      Private Shared Function LoadEcbListeTaureauxSaillie(maxRecords As Integer, idEdition As Integer, dtMaxDernierEnvoi As DateTime, dept As Departement,
                                    estAdherantCpl As Boolean, estAdherantCpv As Boolean, estAdherantHcp As Boolean, estAdherantCplv As Boolean,
                                    isCheptelCpb As Boolean?, ageMinimumMois As Integer?,
                                    nbMinDescendantsCpb As Integer?, nbMaxDescendantsCpb As Integer?,
                                    nbMinDescendantsIpg As Integer?, nbMaxDescendantsIpg As Integer?,
                                    isAvecRefGen As Boolean?,
                                    handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance()
         Dim objColl As CheptelCollection = CheptelCollection.NewInstance()
         ConnectDataProcessingEvents(objColl, dao, handler)

         ' CdEdit receives idEdition alone, because this search has no start/end edition range.
         Dim param_CdEdit As New SqlParameter("CdEdit", SqlDbType.Int)
         Dim param_DtMaxDernierEnvoi As New SqlParameter("DtMaxDernierEnvoi", SqlDbType.DateTime)
         Dim param_Departement As New SqlParameter("Departement", SqlDbType.VarChar, 3)
         Dim param_AdhCL As New SqlParameter("AdhCL", SqlDbType.Bit)
         Dim param_AdhCCBV As New SqlParameter("AdhCCBV", SqlDbType.Bit)
         Dim param_AdhHCP As New SqlParameter("AdhHCP", SqlDbType.Bit)
         Dim param_AdhCLCCBV As New SqlParameter("AdhCLCCBV", SqlDbType.Bit)

         Dim sqlparam_TestCheptelCPB As New SqlParameter("bTestCheptelCPB", SqlDbType.Bit)
         Dim sqlparam_CheptelCPB As New SqlParameter("CheptelCPB", SqlDbType.Bit)
         Dim sqlparam_TestAgeMinimumMois As New SqlParameter("bTestAgeMinimumMois", SqlDbType.Bit)
         Dim sqlparam_AgeMinimumMois As New SqlParameter("AgeMinimumMois", SqlDbType.Int)
         Dim sqlparam_TestNbDescendantsCPB As New SqlParameter("bTestNbDescendantsCPB", SqlDbType.Bit)
         Dim sqlparam_MinNbDescendantsCPB As New SqlParameter("MinNbDescendantsCPB", SqlDbType.Int)
         Dim sqlparam_MaxNbDescendantsCPB As New SqlParameter("MaxNbDescendantsCPB", SqlDbType.Int)
         Dim sqlparam_TestNbDescendantsIPG As New SqlParameter("bTestNbDescendantsIPG", SqlDbType.Bit)
         Dim sqlparam_MinNbDescendantsIPG As New SqlParameter("MinNbDescendantsIPG", SqlDbType.Int)
         Dim sqlparam_MaxNbDescendantsIPG As New SqlParameter("MaxNbDescendantsIPG", SqlDbType.Int)
         Dim sqlparam_TestAvecRefGen As New SqlParameter("bTestAvecRefGen", SqlDbType.Bit)
         Dim sqlparam_AvecRefGen As New SqlParameter("AvecRefGen", SqlDbType.Bit)

         param_CdEdit.Value = idEdition
         ' dtMaxDernierEnvoi is a non-nullable DateTime, so it is always sent and has no test bit.
         param_DtMaxDernierEnvoi.Value = dtMaxDernierEnvoi
         If (dept = Departement.DEPT_DALTERIO) Then
            param_Departement.Value = "67%"
         ElseIf (dept = Departement.DEPT_HAUT_RHIN) Then
            param_Departement.Value = "68%"
         ElseIf (dept = Departement.DEPT_META_67_68) Then
            param_Departement.Value = "6%"
         Else
            param_Departement.Value = "%"
         End If
         ' The argument-to-parameter mapping is the same as in LoadCheptelBovin: Cpl to AdhCL, Cpv
         ' to AdhCCBV, Hcp to AdhHCP and Cplv to AdhCLCCBV.
         param_AdhCL.Value = estAdherantCpl
         param_AdhCCBV.Value = estAdherantCpv
         param_AdhHCP.Value = estAdherantHcp
         param_AdhCLCCBV.Value = estAdherantCplv

         ' isCheptelCpb follows the same two-bit pattern as in LoadCheptelBovin.
         If isCheptelCpb.HasValue Then
            sqlparam_TestCheptelCPB.Value = True
            sqlparam_CheptelCPB.Value = isCheptelCpb.Value
         Else
            sqlparam_TestCheptelCPB.Value = False
            sqlparam_CheptelCPB.Value = False
         End If

         If ageMinimumMois.HasValue Then
            sqlparam_TestAgeMinimumMois.Value = True
            ' The nullable itself is assigned, and since it has a value it boxes to its Integer.
            ' The fallback 0 below is paired with a False test bit.
            sqlparam_AgeMinimumMois.Value = ageMinimumMois
         Else
            sqlparam_TestAgeMinimumMois.Value = False
            sqlparam_AgeMinimumMois.Value = 0
         End If

         ' A range is tested only when both bounds are present, and a single bound turns the whole
         ' test off. For example, min 5 with max Nothing sends (False, 0, 0), while min 2 with max
         ' 10 sends (True, 2, 10).
         If nbMinDescendantsCpb.HasValue And nbMaxDescendantsCpb.HasValue Then
            sqlparam_TestNbDescendantsCPB.Value = True
            sqlparam_MinNbDescendantsCPB.Value = nbMinDescendantsCpb
            sqlparam_MaxNbDescendantsCPB.Value = nbMaxDescendantsCpb
         Else
            sqlparam_TestNbDescendantsCPB.Value = False
            sqlparam_MinNbDescendantsCPB.Value = 0
            sqlparam_MaxNbDescendantsCPB.Value = 0
         End If

         ' IPG descendant counts follow the same both-or-nothing rule, independently of the CPB
         ' range.
         If nbMinDescendantsIpg.HasValue And nbMaxDescendantsIpg.HasValue Then
            sqlparam_TestNbDescendantsIPG.Value = True
            sqlparam_MinNbDescendantsIPG.Value = nbMinDescendantsIpg
            sqlparam_MaxNbDescendantsIPG.Value = nbMaxDescendantsIpg
         Else
            sqlparam_TestNbDescendantsIPG.Value = False
            sqlparam_MinNbDescendantsIPG.Value = 0
            sqlparam_MaxNbDescendantsIPG.Value = 0
         End If

         ' The RefGen filter is tested only when isAvecRefGen has a value.
         If isAvecRefGen.HasValue Then
            sqlparam_TestAvecRefGen.Value = True
            sqlparam_AvecRefGen.Value = isAvecRefGen.Value
         Else
            sqlparam_TestAvecRefGen.Value = False
            sqlparam_AvecRefGen.Value = False
         End If

         Dim dtbl As DataTable = dao.GetDataTable(handler,
                                 CommandType.StoredProcedure,
                                 "ede.sp_cherche_edit_masse_liste_taureaux_adn",
                                 {param_CdEdit, param_DtMaxDernierEnvoi, param_Departement, param_AdhCL, param_AdhCCBV, param_AdhHCP, param_AdhCLCCBV,
                                        sqlparam_TestCheptelCPB, sqlparam_CheptelCPB,
                                        sqlparam_TestAgeMinimumMois, sqlparam_AgeMinimumMois,
                                        sqlparam_TestNbDescendantsCPB, sqlparam_MinNbDescendantsCPB, sqlparam_MaxNbDescendantsCPB,
                                        sqlparam_TestNbDescendantsIPG, sqlparam_MinNbDescendantsIPG, sqlparam_MaxNbDescendantsIPG,
                                        sqlparam_TestAvecRefGen, sqlparam_AvecRefGen
                                 }
                              )
         If (dtbl Is Nothing) Then
            objColl = Nothing
         Else
            ' The row cut is the same as in LoadCheptelBovin.
            If (maxRecords > 0) Then
               While (dtbl.Rows.Count > maxRecords)
                  dtbl.Rows.RemoveAt(dtbl.Rows.Count - 1)
               End While
            End If
            objColl.Fill(True, dtbl)
         End If
         DisconnectDataProcessingEvents(objColl, dao, handler)

         Return objColl
      End Function

      ''' <summary>
      ''' Searches ede.sp_cherche_edit_masse_OC_actifs. The model code is first turned into a
      ''' start/end edition range, and the year is required for its two-character code. The
      ''' I1-without-I2 flag and its window are always sent, whatever the flag's value.
      ''' </summary>
      Private Shared Function InternalLoadForCheptelOC(ByVal maxRecords As Integer, ByVal codeModele As Int32,
                           ByVal dept As Departement, ByVal an As Annee, ByVal bSearchMasse As Boolean, ByVal bSearchPonct As Boolean,
                           ByVal bOnlyI1SansI2 As Boolean, ByVal dtDebRechI2 As DateTime, ByVal dtFinRechI2 As DateTime,
                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         If (an Is Nothing) Then
            throw new ArgumentNullException("an")
         End If
         Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance()
         Dim objColl As CheptelCollection = CheptelCollection.NewInstance()
         ConnectDataProcessingEvents(objColl, dao, handler)

         Dim sqlparam_idEditDeb As New SqlParameter("idEditDeb", SqlDbType.Int)
         Dim sqlparam_idEditFin As New SqlParameter("idEditFin", SqlDbType.Int)
         Dim sqlparam_Departement As New SqlParameter("Departement", SqlDbType.VarChar, 3)
         Dim sqlparam_SearchMasse As New SqlParameter("SearchMasse", SqlDbType.Bit)
         Dim sqlparam_SearchPonct As New SqlParameter("SearchPonct", SqlDbType.Bit)
         Dim sqlparam_CdAnnee As New SqlParameter("CdAnnee", SqlDbType.Char, 2)
         Dim sqlparam_OnlyI1SansI2 As New SqlParameter("OnlyI1SansI2", SqlDbType.Bit)
         Dim sqlparam_DtDebVerifI1SansI2 As New SqlParameter("DtDebVerifI1SansI2", SqlDbType.DateTime)
         Dim sqlparam_DtFinVerifI1SansI2 As New SqlParameter("DtFinVerifI1SansI2", SqlDbType.DateTime)

         ' Codes 1001 to 1099 are widened to a range: 1001–1004 for codes 1001 to 1004, and
         ' 1004–1099 for codes 1005 to 1099. Any other code is searched on its own. For example,
         ' 1002 sends (1001, 1004), 1050 sends (1004, 1099) and 2000 sends (2000, 2000).
         If (1001 <= codeModele And codeModele <= 1099) Then
            If (1001 <= codeModele And codeModele <= 1004) Then
               sqlparam_idEditDeb.Value = 1001
               sqlparam_idEditFin.Value = 1004
            Else
               ' 1004 is the start of this range and also the end of the first one, so that
               ' edition id falls in both.
               sqlparam_idEditDeb.Value = 1004
               sqlparam_idEditFin.Value = 1099
            End If
         Else
            sqlparam_idEditDeb.Value = codeModele
            sqlparam_idEditFin.Value = codeModele
         End If

         If (dept = Departement.DEPT_DALTERIO) Then
            sqlparam_Departement.Value = "67%"
         ElseIf (dept = Departement.DEPT_HAUT_RHIN) Then
            sqlparam_Departement.Value = "68%"
         ElseIf (dept = Departement.DEPT_META_67_68) Then
            sqlparam_Departement.Value = "6%"
         Else
            sqlparam_Departement.Value = "%"
         End If

         sqlparam_CdAnnee.Value = an.Notation2Chiffres
         sqlparam_SearchMasse.Value = bSearchMasse
         sqlparam_SearchPonct.Value = bSearchPonct
         ' The window is sent even when bOnlyI1SansI2 is False, and the shorter public overloads
         ' fill it with DateTime.Now.
         sqlparam_OnlyI1SansI2.Value = bOnlyI1SansI2
         sqlparam_DtDebVerifI1SansI2.Value = dtDebRechI2
         sqlparam_DtFinVerifI1SansI2.Value = dtFinRechI2

         Dim dtbl As DataTable = dao.GetDataTable(handler,
                                 CommandType.StoredProcedure,
                                 "ede.sp_cherche_edit_masse_OC_actifs",
                                 {sqlparam_idEditDeb, sqlparam_idEditFin, sqlparam_Departement, sqlparam_SearchMasse, sqlparam_SearchPonct, sqlparam_CdAnnee, sqlparam_OnlyI1SansI2, sqlparam_DtDebVerifI1SansI2, sqlparam_DtFinVerifI1SansI2}
                              )
         ' The same Nothing-table rule and row cut apply as in the other edition searches.
         If (dtbl Is Nothing) Then
            objColl = Nothing
         Else
            If (maxRecords > 0) Then
               While (dtbl.Rows.Count > maxRecords)
                  dtbl.Rows.RemoveAt(dtbl.Rows.Count - 1)
               End While
            End If
            objColl.Fill(True, dtbl)
         End If
         DisconnectDataProcessingEvents(objColl, dao, handler)

         Return objColl
      End Function

      ''' <summary>
      ''' Searches ede.sp_cherche_edit_masse_porcin_actif for one model (or the 2901–2902 pair), one
      ''' department pattern and one year. The year is required for its two-character code.
      ''' </summary>
      Private Shared Function InternalLoadCheptelPorcin(ByVal maxRecords As Integer, ByVal codeModele As Int32,
                           ByVal dept As Departement, ByVal an As Annee, ByVal bSearchMasse As Boolean, ByVal bSearchPonct As Boolean,
                           ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CheptelCollection
         If (an Is Nothing) Then
            throw New ArgumentNullException("an")
         End If
         Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance()
         Dim objColl As CheptelCollection = CheptelCollection.NewInstance()
         ConnectDataProcessingEvents(objColl, dao, handler)

         Dim sqlparam_idEditDeb As New SqlParameter("idEditDeb", SqlDbType.Int)
         Dim sqlparam_idEditFin As New SqlParameter("idEditFin", SqlDbType.Int)
         Dim sqlparam_Departement As New SqlParameter("Departement", SqlDbType.VarChar, 3)
         Dim sqlparam_CdAnnee As New SqlParameter("CdAnnee", SqlDbType.Char, 2)
         Dim sqlparam_SearchMasse As New SqlParameter("SearchMasse", SqlDbType.Int)
         Dim sqlparam_SearchPonct As New SqlParameter("SearchPonct", SqlDbType.Int)

         ' Only 2902 is widened: it sends (2901, 2902), so the range covers 2901 as well. A code
         ' of 2901 itself sends (2901, 2901).
         If (codeModele = 2902) Then
            sqlparam_idEditDeb.Value = 2901
            sqlparam_idEditFin.Value = 2902
         Else
            sqlparam_idEditDeb.Value = codeModele
            sqlparam_idEditFin.Value = codeModele
         End If

         If (dept = Departement.DEPT_DALTERIO) Then
            sqlparam_Departement.Value = "67%"
         ElseIf (dept = Departement.DEPT_HAUT_RHIN) Then
            sqlparam_Departement.Value = "68%"
         ElseIf (dept = Departement.DEPT_META_67_68) Then
            sqlparam_Departement.Value = "6%"
         Else
            sqlparam_Departement.Value = "%"
         End If
         ' CdAnnee gets the same two-character code as in the OC and bovine searches.
         sqlparam_CdAnnee.Value = an.Notation2Chiffres
         sqlparam_SearchMasse.Value = bSearchMasse
         sqlparam_SearchPonct.Value = bSearchPonct

         Dim dtbl As DataTable = dao.GetDataTable(handler,
                                                  CommandType.StoredProcedure,
                                                  "ede.sp_cherche_edit_masse_porcin_actif",
                                                  {sqlparam_idEditDeb, sqlparam_idEditFin, sqlparam_Departement, sqlparam_CdAnnee, sqlparam_SearchMasse, sqlparam_SearchPonct}
                                                  )
         If (dtbl Is Nothing) Then
            objColl = Nothing
         Else
            ' The trimming is the same as in the other edition searches: when maxRecords is
            ' positive, the first maxRecords rows are kept.
            If (maxRecords > 0) Then
               While (dtbl.Rows.Count > maxRecords)
                  dtbl.Rows.RemoveAt(dtbl.Rows.Count - 1)
               End While
            End If
            objColl.Fill(True, dtbl)
         End If
         ' Events are disconnected on both branches, after Fill, mirroring the connection made
         ' right after the collection was created.
         DisconnectDataProcessingEvents(objColl, dao, handler)

         Return objColl
      End Function

#End Region

	End Class

End Namespace
