Namespace Objets
    ''' <summary>Collection d'objets de type <see cref="T:Lordaren.Facturation.Objets.ResteMuseImport"></see>.</summary>
    <Serializable()>
    Public NotInheritable Class ResteMuseImportCollection

        Inherits GallaTor.Objets.Core.BaseUpdatableDataEntityCollection(Of ResteMuseImport)


        Private Sub New()
            MyBase.New()
        End Sub

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property


#Region "Sérialisation"

        ''' <summary>Constructeur privé pour la désérialisation.</summary>
        ''' <param name="info">Informations de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation.</param>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.New(info, context)

        End Sub

        ''' <summary>Remplissage d'un <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> avec les données nécessaires pour désérialiser cet objet.</summary>
        ''' <param name="info">Informations de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation.</param>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#Region "Méthodes de création"

        ''' <summary>Créer une nouvelle collection.</summary>
        ''' <returns>Retourne la collection ainsi créée.</returns>
        Public Shared Function NewInstance() As ResteMuseImportCollection

            Return New ResteMuseImportCollection

        End Function


        ''' <summary>Charger tous les éléments contenus dans le fichier de type "Reste à mettre à miction", sans envoi d'événements</summary>
        ''' <param name="museFile">Chemin du fichier à importer.</param>
        ''' <returns>Retourne la collection ainsi chargée.</returns>
        ''' <exception cref="T:System.ArgumentNullException">Si <paramref name="museFile"></paramref> vaut <c>Nothing</c> (<c>Null</c> en C#).</exception>
        Public Shared Function Load(museFile As IO.FileInfo) As ResteMuseImportCollection

            Return LoadAll(museFile, Nothing)

        End Function


        ''' <summary>Charger tous les éléments contenus dans le fichier de type "Reste à mettre à miction".</summary>
        ''' <param name="museFile">Chemin du fichier à importer.</param>
        ''' <param name="handler">Gestionnaire d'événements s'intéressant aux modifications de la collection.</param>
        ''' <returns>Retourne la collection ainsi chargée.</returns>
        ''' <exception cref="T:System.ArgumentNullException">Si <paramref name="museFile"></paramref> vaut <c>Nothing</c> (<c>Null</c> en C#).</exception>
        Public Shared Function Load(museFile As IO.FileInfo,
                                    handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ResteMuseImportCollection

            Return LoadAll(museFile, handler)

        End Function


        ''' <summary>Charger tous les éléments contenus dans le fichier de type "Reste à mettre à miction".</summary>
        ''' <param name="museFile">Chemin du fichier à importer.</param>
        ''' <param name="handler">Gestionnaire d'événements s'intéressant aux modifications de la collection.</param>
        ''' <returns>Retourne la collection ainsi chargée.</returns>
        Private Shared Function LoadAll(museFile As IO.FileInfo,
                                        handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ResteMuseImportCollection
            ' The argument is checked before any file is opened or created.
            If museFile Is Nothing Then
                Throw New ArgumentNullException(NameOf(museFile))
            End If

            ' copie du fichier dans le répertoire courant
            Dim strCopy As String = IO.Directory.GetCurrentDirectory() & "\" & museFile.Name
            ' A file that already sits in the current directory would be its own copy, overwritten
            ' and then deleted: its copy goes to a temporary file instead.
            If String.Equals(museFile.DirectoryName, IO.Directory.GetCurrentDirectory(), StringComparison.OrdinalIgnoreCase) Then
                strCopy = IO.Path.GetTempFileName()
            End If

            ' lecture du fichier à importer
            Dim i As Integer = 0
            Dim line As String
            Dim milieuLigne As String
            Dim finLigne As String

            ' The reader and the writer both use the system ANSI code page, so characters outside
            ' ASCII come back out as they went in.
            Using sr As New IO.StreamReader(museFile.FullName, System.Text.Encoding.Default)

                Using sw As New IO.StreamWriter(strCopy, False, System.Text.Encoding.Default)

                    Do While Not sr.EndOfStream
                        line = sr.ReadLine
                        i += 1

                        ' The header line is copied unchanged, so its semicolons still separate
                        ' the column names.
                        If i <= 1 Then
                            ' Ne pas traiter la 1ère ligne

                        Else
                            ' Each data line has a fixed layout. Characters 0–27 are kept, the 50
                            ' characters from 28 to 77 have their semicolons blanked, and
                            ' everything from 78 is kept. A line shorter than 78 characters makes
                            ' Substring throw before any row is parsed. Example: a 100-character
                            ' line gives 28 + 50 + 22 characters.
                            Dim debutLigne As String = line.Substring(0, 28)
                            milieuLigne = line.Substring(28, 50)
                            ' Each semicolon is replaced by a space, not removed, so the line
                            ' length and the positions after this field stay the same. Semicolons
                            ' inside this free-text field would otherwise split it into extra
                            ' columns.
                            milieuLigne = milieuLigne.Replace(";", " ")
                            finLigne = line.Substring(78)
                            line = debutLigne &
                                   milieuLigne &
                                   finLigne

                        End If
                        sw.WriteLine(line)

                    Loop

                    sw.Flush()
                End Using
            End Using

            Dim resteImports As ResteMuseImportCollection = Lordaren.Facturation.Objets.ResteMuseImportCollection.NewInstance


            ' Créer un format Number personnalisé : Séparateurs des décimales '.' au lieu de ','
            Dim nfi As Globalization.NumberFormatInfo = New Globalization.NumberFormatInfo
            nfi.NumberDecimalSeparator = "."
            nfi.CurrencyDecimalSeparator = "."

            ' The handler is attached before Fill so it receives the fill events, and it is
            ' detached afterwards. Passing Nothing means no events are sent.
            ConnectDataProcessingEvents(resteImports, Nothing, handler)

            Using ds As DataSet = GallaTor.Data.Common.TextToDataSet.Convert(strCopy, "ResteMuse", ";")
                Dim dt As DataTable = ds.Tables.Item("ResteMuse")
                ' If the expected table is missing, the method returns Nothing, not an empty
                ' collection. The copy is still deleted.
                If dt Is Nothing Then
                    resteImports = Nothing
                Else

                    With dt
                        ' A rename to the same name only requires that the column exists.
                        ' Columns.Item returns Nothing for an unknown name, so a missing mandatory
                        ' column makes the rename fail. Optional columns are guarded by Contains.
                        ' For each pair of spellings, only one may be present, because both are
                        ' renamed to the same name.
                        .Columns.Item("Etablissement").ColumnName = "Etablissement"     ' 1 Code de l'établissement sur 3 positions 
                        .Columns.Item("Comptabilite").ColumnName = "Comptabilite"       ' 2 sur 3 positions 
                        .Columns.Item("Exercice").ColumnName = "Exercice"               ' 3  sur 4 positions 
                        .Columns.Item("Code_journal").ColumnName = "CodeJournal"        ' 4 sur 4 positions 
                        .Columns.Item("Numero_de_brouilard").ColumnName = "NumBrouillard" ' 5 sur 6 positions 
                        .Columns.Item("Mois_comptable").ColumnName = "MoisComptable"    ' 6 sur 2 positions 
                        .Columns.Item("Libelle_ecriture").ColumnName = "LibelleEcriture" ' 7 sur 30 positions
                        .Columns.Item("Compte_impute").ColumnName = "CompteImpute"      ' 8 sur 9 positions
                        .Columns.Item("Libelle_du_compte").ColumnName = "LibelleCompte" ' 9 Libellé 
                        If .Columns.Contains("Lettrage") Then .Columns.Item("Lettrage").ColumnName = "Lettrage"       ' 10 Clé de lettrage  
                        If .Columns.Contains("Cle_de_lettrage") Then .Columns.Item("Cle_de_lettrage").ColumnName = "Lettrage"
                        .Columns.Item("Nature_de_tiers").ColumnName = "NatureTiers"     ' 11 Nature du tiers
                        If .Columns.Contains("Code_tiers") Then .Columns.Item("Code_tiers").ColumnName = "CodeTiers"     ' 12 Code du tiers
                        If .Columns.Contains("Code_du_tiers") Then .Columns.Item("Code_du_tiers").ColumnName = "CodeTiers"
                        .Columns.Item("Raison_sociale").ColumnName = "RaisonSociale"    ' 13 Raison sociale
                        .Columns.Item("Date_d_ecriture").ColumnName = "DtEcriture"      ' 14 sur 6 positions 
                        .Columns.Item("Montant_debit").ColumnName = "Debit"             ' 15 
                        .Columns.Item("Montant_credit").ColumnName = "Credit"           ' 16 
                        If .Columns.Contains("Niveau_de_relance") Then .Columns.Item("Niveau_de_relance").ColumnName = "NiveauRelance"        ' 17 Niveau de relance 
                        If .Columns.Contains("Date_derniere_relance") Then .Columns.Item("Date_derniere_relance").ColumnName = "DtDerniereRelance"
                        If .Columns.Contains("Date_de_derniere_relance") Then .Columns.Item("Date_de_derniere_relance").ColumnName = "DtDerniereRelance"    ' 18 Date de la dernière relance donnée au fichier de travail   
                        If .Columns.Contains("Commentaire_relance") Then .Columns.Item("Commentaire_relance").ColumnName = "CommentaireRelance"        ' 19 Commentaire relance
                        If .Columns.Contains("Commentaire_de_relance") Then .Columns.Item("Commentaire_de_relance").ColumnName = "CommentaireRelance"
                        If .Columns.Contains("Observations") Then .Columns.Item("Observations").ColumnName = "Observations"         ' 20 Observations
                    End With

                    ' Debit and credit are converted before Fill, so the records receive decimal
                    ' values, not raw text.
                    For Each dr As DataRow In dt.Rows
                        dr.Item("Debit") = Decimal.Parse(dr.Item("Debit").ToString.Trim(), nfi)
                        dr.Item("Credit") = Decimal.Parse(dr.Item("Credit").ToString.Trim(), nfi)
                    Next

                    resteImports.Fill(True, dt)
                End If
            End Using

            DisconnectDataProcessingEvents(resteImports, Nothing, handler)


            If IO.File.Exists(strCopy) Then
                IO.File.Delete(strCopy)
            End If

            Return resteImports

        End Function


#End Region

    End Class

End Namespace
