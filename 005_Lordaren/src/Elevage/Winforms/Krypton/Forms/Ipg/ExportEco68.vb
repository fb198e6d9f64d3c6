' Exports a semicolon-separated CSV of animal records for the members returned by a stored
' procedure. On extract, it queries the members, then queries each member's period extract from
' the chosen start date to the latest anniversary of that member's closing date, collecting every
' row in memory. Each row becomes a BovinRecord, exit data later than the closing date is blanked,
' and records are merged by herd and animal so each pair appears once. The merged set is written
' with a header line, while base-form helpers drive the status text and progress bar.
Imports System.Data
Imports System.IO
Imports System.Text

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.UI
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton
Imports GallaTor.Winforms.Krypton.Controls

Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Winforms.Krypton.IO.Imports

Namespace Elevage.Winforms.Krypton.Forms.Ipg
Partial Public NotInheritable Class ExportEco68
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm


#Region " CONSTRUCTEURS "

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

#End Region


#Region " METHODES PRIVEES "

    Private Sub For_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load
        With txtFile
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Filter = "Fichier CSV (*.csv)|*.csv"
            ' The default target is TEGE.csv on the user's desktop.
            .NomFichier = Path.Combine(.InitialDirectory, "TEGE.csv")
        End With
        Dim anneePrec = New Annee(DateTime.Now)
        ' The extraction start defaults to five years before the PremierJour of the current date's
        ' Annee.
        Me.txtDtExtractFrom.Value = anneePrec.PremierJour.AddYears(-5)
    End Sub

	Private Sub btnFermer_Click(sender As Object, e As EventArgs) _
		Handles btnFermer.Click

		Me.Close()
	End Sub

    Private Sub btnExtract_Click(sender As Object, e As EventArgs) _
        Handles btnExtract.Click

        ' A destination file is required; otherwise the critical message in the Else branch is
        ' shown and nothing is queried.
        If Not Me.txtFile.Fichier Is Nothing Then
            ' DateTime.MinValue is treated as an unset start date.
            If Me.txtDtExtractFrom.Value = DateTime.MinValue Then
                UserMessage.MessageCritical(
                    "Date de début d'extraction non définie !",
                    "La date de début d'extraction n'est pas définie.")
                Return
            End If
            ' Récupération des données
            Dim records As New List(Of DataRow)
            ' One worker serves every query and is disposed once all rows are collected; passing
            ' HandleBaseFormEvents lets the overridden Begin actions below update the status bar.
            Using dw = EdeDataWorker.NewInstance
                'Récupération des adhérents au programme ECO68
                Dim tbAdherents = dw.GetDataTable(
                    AddressOf Me.HandleBaseFormEvents,
                    CommandType.StoredProcedure, "ede.sp_ECOSCP_Adherents",
                    {New Microsoft.Data.SqlClient.SqlParameter("DtRech", DateTime.Now)})
                For Each rAdh As DataRow In tbAdherents.Rows
                    Dim cheptel As String = rAdh("NumCheptel").ToString()
                    Dim cloture As DateTime = CDate(rAdh("DateCloture"))
                    ' The extract ends at the latest closing anniversary not after today, so each
                    ' member gets its own end date.
                    Dim dateLastCloture = Me.GetLastDateCloture(cloture)
                    Dim tbExtract = dw.GetDataTable(
                        AddressOf Me.HandleBaseFormEvents,
                        CommandType.StoredProcedure, "ede.sp_ECOSCP_ExtractPeriode",
                        New Microsoft.Data.SqlClient.SqlParameter("Cheptel", cheptel),
                        New Microsoft.Data.SqlClient.SqlParameter("FromDate", Me.txtDtExtractFrom.Value),
                        New Microsoft.Data.SqlClient.SqlParameter("ToDate", dateLastCloture))
                    ' All rows are gathered before processing so the progress bar can be sized
                    ' from the full count.
                    For Each rExtr As DataRow In tbExtract.Rows
                        records.Add(rExtr)
                    Next
                Next
            End Using
            ' Création d'un nouveau fichier CSV
            Dim dictCsv As New Dictionary(Of String, BovinRecord)
            Me.StatusSetInfo(FormIcons.Processing, "Traitement du résultat de la requête ...")
            Me.ProgressBarInitialize(records.Count)
            Dim cptBoubl = 0
            Dim cptRow = 0
            For Each r As DataRow In records
                Dim rcd As BovinRecord = Me.BuildRecord(r)
                ' Dates are held as yyyy.MM.dd strings, so ordinal comparison matches
                ' chronological order; an exit of 2023.07.01 with closing 2023.06.30 is dropped,
                ' and an empty exit is never greater.
                If rcd.TdSortie > rcd.DtCloture.ToString("yyyy.MM.dd") Then
                    ' Si la date de sortie est > à la date de clôture, 
                    '  nous l'ignorons
                    rcd.TdSortie = String.Empty
                    rcd.CauseS = String.Empty
                End If
                ' The key combines herd and animal, so the same animal in two herds yields two
                ' lines.
                Dim k = String.Format("{0}-{1}", rcd.Cheptel, rcd.Bovin)
                Dim rcdExist As BovinRecord = Nothing
                If dictCsv.TryGetValue(k, rcdExist) Then
                    ' The earliest entry date wins, together with its entry cause.
                    If rcd.TdEntree < rcdExist.TdEntree Then
                        rcdExist.TdEntree = rcd.TdEntree
                        rcdExist.CauseE = rcd.CauseE
                    End If
                    ' If any row for the animal has no exit, the merged record ends up with none;
                    ' otherwise the latest exit is kept. Once the stored exit is empty it stays
                    ' empty.
                    If Not String.IsNullOrEmpty(rcdExist.TdSortie) Then
                        If String.IsNullOrEmpty(rcd.TdSortie) Then
                            rcdExist.TdSortie = String.Empty
                            rcdExist.CauseS = String.Empty
                        ElseIf rcd.TdSortie > rcdExist.TdSortie Then
                            rcdExist.TdSortie = rcd.TdSortie
                            rcdExist.CauseS = rcd.CauseS
                        End If
                    End If
                    ' BovinRecord is a class, so rcdExist was already changed in place; this
                    ' assignment stores the same instance.
                    dictCsv(k) = rcdExist
                Else
                    ' Counts distinct keys, which equals the number of data lines written.
                    cptBoubl += 1
                    dictCsv.Add(k, rcd)
                End If
                cptRow += 1
                Me.ProgressBarSetValue(cptRow)
            Next
            Me.ProgressBarReset()
            Me.StatusClearInfo()
            Me.CreateNewCsvFile(Me.txtFile.Fichier, dictCsv.Values)
            UserMessage.MessageInformation(
                "Opération terminée",
                String.Format("Le fichier '{0}' a été créé avec succès à partir de {1} enregistrements. " &
                    "Il compte {2} enregistrements une fois déboublonné.",
                    Me.txtFile.Fichier.FullName, records.Count, cptBoubl))
        Else
            UserMessage.MessageCritical(
                "Fichier de destination non défini !",
                "L'emplacement du fichier de destination n'est pas défini.")
        End If
    End Sub

    ''' <summary>
    ''' Builds this year's anniversary of the closing day and month, falling back one year if it
    ''' lies in the future; closing 30 June on 15 March 2024 gives 30 June 2023, on 1 July 2024
    ''' gives 30 June 2024.
    ''' </summary>
    Private Function GetLastDateCloture(dtCloture As DateTime) As DateTime
        Dim dtNow As DateTime = DateTime.Now
        Dim dtLastCloture As DateTime = New DateTime(dtNow.Year, dtCloture.Month, dtCloture.Day)
        If dtLastCloture <= dtNow Then Return dtLastCloture
        Return New DateTime(dtNow.Year - 1, dtCloture.Month, dtCloture.Day)
    End Function

	''' <summary>
	''' CHEPTEL, BOVIN, SEXE, RACE, TDNAIS, TDENTREE, CAUSEE, NUMMERE and DtCloture are read without
	''' null checks, while the other columns become empty strings when null; dates are formatted as
	''' yyyy.MM.dd for the CSV and the merge comparisons.
	''' </summary>
	Private Function BuildRecord(r As DataRow) As BovinRecord
        Dim nVal As BovinRecord = New BovinRecord() With {
            .Cheptel = r("CHEPTEL").ToString(),
            .Sexe = r("SEXE").ToString,
            .Race = r("RACE").ToString,
            .TdNais = CDate(r("TDNAIS")).ToString("yyyy.MM.dd"),
            .TdEntree = CDate(r("TDENTREE")).ToString("yyyy.MM.dd"),
            .CauseE = r("CAUSEE").ToString
        }
        ' Bovin
        Dim bv = r("BOVIN").ToString.Trim()
        ' Identifiers longer than ten characters keep only their last ten.
        If bv.Length > 10 Then
            nVal.Bovin = bv.Right(10)
        Else
            nVal.Bovin = bv
        End If
        ' Numéro de la mère
        Dim mere = r("NUMMERE").ToString.Trim()
        If mere.Length > 10 Then
            nVal.NumMere = mere.Right(10)
        Else
            nVal.NumMere = mere
        End If
        If Not r.IsNull("TDSORTIE") Then
            nVal.TdSortie = CDate(r("TDSORTIE")).ToString("yyyy.MM.dd")
        Else
            nVal.TdSortie = String.Empty
        End If
        If Not r.IsNull("CAUSES") Then
            nVal.CauseS = r("CAUSES").ToString
        Else
            nVal.CauseS = String.Empty
        End If
        If Not r.IsNull("NOM") Then
            nVal.Nom = r("NOM").ToString.Trim
        Else
            nVal.Nom = String.Empty
        End If
        If Not r.IsNull("TDPREMVEL") Then
            nVal.TdPremVel = CDate(r("TDPREMVEL")).ToString("yyyy.MM.dd")
        Else
            nVal.TdPremVel = String.Empty
        End If
        ' Kept as a DateTime, for the exit filter only; it is not written to the file.
        nVal.DtCloture = CDate(r("DtCloture"))
        Return nVal
    End Function

    Private Sub CreateNewCsvFile(csvFile As FileInfo, records As IEnumerable(Of BovinRecord))
        ' Deleting first means OpenOrCreate always starts an empty file, so no stale bytes from a
        ' longer previous file remain.
        If csvFile.Exists Then csvFile.Delete()
        Using csvStream = File.Open(csvFile.FullName, FileMode.OpenOrCreate, FileAccess.ReadWrite)
            ' Encoding.UTF8 makes the writer emit a byte order mark at the start of the file.
            Using writer As New StreamWriter(csvStream, Encoding.UTF8)
                ' Ecriture de l'entête
                writer.WriteLine("CHEPTEL;BOVIN;SEXE;RACE;TDNAIS;TDENTREE;CAUSEE;TDSORTIE;CAUSES;NOM;NUMMERE;TDPREMVEL")
                writer.Flush()
                ' Ecriture des enregistrements
                Me.StatusSetInfo(FormIcons.Processing, "Ecriture des enregistrements dans le fichier ...")
                Me.ProgressBarInitialize(records.Count)
                Dim cpt = 0
                For Each rcd In records
                    writer.WriteLine(rcd.ToCsv)
                    ' The counter is tested before it is incremented, so a flush follows records
                    ' 1, 101, 201 and so on.
                    If cpt Mod 100 = 0 Then
                        writer.Flush()
                    End If
                    cpt += 1
                    Me.ProgressBarSetValue(cpt)
                Next
                ' Final flush of the remaining lines before the writer and stream are disposed.
                writer.Flush()
                Me.ProgressBarReset()
                Me.StatusClearInfo()
            End Using
        End Using
    End Sub

#End Region


#Region " CLASSES PRIVEES "

    ''' <summary>
    ''' One output line: every field except DtCloture is already formatted text ready for the CSV.
    ''' </summary>
    Private Class BovinRecord
        Public Cheptel As String
        Public Bovin As String
        Public Sexe As String
        Public Race As String
        Public TdNais As String
        Public TdEntree As String
        Public CauseE As String
        Public TdSortie As String
        Public CauseS As String
        Public Nom As String
        Public NumMere As String
        Public TdPremVel As String
        Public DtCloture As DateTime

        ''' <summary>
        ''' Joins the fields in the same order as the header, separated by semicolons; values are
        ''' appended as is, without quoting.
        ''' </summary>
        Public Function ToCsv() As String
            Dim b As New StringBuilder()
            With b
                .Append(Cheptel)
                .Append(";"c)
                .Append(Bovin)
                .Append(";"c)
                .Append(Sexe)
                .Append(";"c)
                .Append(Race)
                .Append(";"c)
                .Append(TdNais)
                .Append(";"c)
                .Append(TdEntree)
                .Append(";"c)
                .Append(CauseE)
                .Append(";"c)
                .Append(TdSortie)
                .Append(";"c)
                .Append(CauseS)
                .Append(";"c)
                .Append(Nom)
                .Append(";"c)
                .Append(NumMere)
                .Append(";"c)
                .Append(TdPremVel)
            End With
            Return b.ToString()
        End Function
    End Class

#End Region


#Region " METHODES OVERRIDEES "

    ''' <summary>
    ''' Called when the worker starts a query, so the status bar shows the search step.
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(e As GallaTor.Data.BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des éléments ...")
    End Sub

    ''' <summary>
    ''' Called when the worker starts loading results, so the status bar shows the loading step.
    ''' </summary>
    Protected Overrides Sub BeginLoadDataAction(e As GallaTor.Data.BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        Me.StatusSetInfo(FormIcons.Import, "Chargement des éléments ...")
    End Sub

#End Region

End Class
End Namespace
