' Moves the database from version 76 to 77 by registering the GESTIPG_AL application. The
' following updaters look up its IdApplication by this code.
Imports System.Runtime.CompilerServices
Imports Lordaren.Elevage.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    Friend NotInheritable Class Version0076To0077Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 76, 77)
        End Sub

#End Region

#Region "Methods"

        Protected Overrides Sub FillSqlCommands()

            ' progs.AUTH_APPLICATION
            Enqueue("INSERT INTO progs.AUTH_APPLICATION (Nom, CodeApplication) VALUES ('GestIPG Quarelia', 'GESTIPG_AL');")

        End Sub

#End Region

    End Class
End Namespace
