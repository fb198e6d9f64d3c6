' Copies the profiles and right types of application 4 to GESTIPG_AL. GetCodeApplication must run
' first because the INSERTs built by CreateProfils and CreateTypeDroits embed the id it stores in
' _CdApplication. Source rows are read at once through DatabaseWorker, while the INSERTs are only
' queued.
Imports System.Runtime.CompilerServices
Imports Lordaren.Elevage.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions

Namespace Lordaren.Elevage.Data.Updates
    Friend NotInheritable Class Version0077To0078Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' IdApplication of GESTIPG_AL; it stays 0 until GetCodeApplication has run.
        ''' </summary>
        Private _CdApplication As Integer

#Region "Constructor"

        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 77, 78)
        End Sub

#End Region

#Region "Methods (protected)"

        Protected Overrides Sub FillSqlCommands()

            GetCodeApplication()
            CreateProfils()
            CreateTypeDroits()

        End Sub

#End Region

#Region "Methods"

        Private Sub GetCodeApplication()
            ' Relies on the GESTIPG_AL row that the 76-to-77 update inserts.
            Dim dr As DataRow = DatabaseWorker.GetDataRow(CommandType.Text, "SELECT * FROM progs.AUTH_APPLICATION WHERE CodeApplication='GESTIPG_AL';")
            _CdApplication = CInt(dr("IdApplication"))
        End Sub

        Private Sub CreateProfils()
            Dim dt As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT * FROM progs.AUTH_PROFILS WHERE CdApplication=4;")
            For Each dr As DataRow In dt.Rows
                ' Apostrophes are doubled so the copied text stays a valid SQL literal.
                Dim nomProfil As String = dr("NomProfil").ToString.Replace("'", "''")
                Dim description As String = dr("Description").ToString.Replace("'", "''")
                ' Placeholder {2} is the new application id, so each copy keeps its name and
                ' description under GESTIPG_AL.
                Enqueue("INSERT INTO progs.AUTH_PROFILS (CdApplication, NomProfil, Description) VALUES ({2}, '{0}', '{1}');".ToFormatInvariant(nomProfil, description, _CdApplication))
            Next
        End Sub

        Private Sub CreateTypeDroits()
            Dim dt As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT * FROM progs.AUTH_TYPEDROITS WHERE CdApplication=4;")
            For Each dr As DataRow In dt.Rows
                ' The type code is copied unchanged, so the same IdTypeDroit exists under both
                ' applications and can be matched later.
                Dim idTypeDroit As String = dr("IdTypeDroit").ToString.Replace("'", "''")
                Dim libelle As String = dr("Libelle").ToString.Replace("'", "''")
                Enqueue("INSERT INTO progs.AUTH_TYPEDROITS (IdTypeDroit, CdApplication, Libelle) VALUES ('{0}', {2}, '{1}');".ToFormatInvariant(idTypeDroit, libelle, _CdApplication))
            Next
        End Sub

#End Region

    End Class
End Namespace
