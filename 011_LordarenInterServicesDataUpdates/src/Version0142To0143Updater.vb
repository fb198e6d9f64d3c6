' Moves the database from schema version 142 to 143 by queuing four reference-code inserts.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0142To0143Updater

        Inherits BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 142, 143)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            Maj_TB_REF()
        End Sub

        ''' <summary>
        ''' Adds four COMODE codes, Ovins and Caprins variants of Repro. and Engr., labelled with
        ''' the last census. The inserts are not guarded against existing rows, so the step relies
        ''' on running once per database.
        ''' </summary>
        Private Sub Maj_TB_REF()
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','CIOR','C.I.E Ovins Repro. (Dernier recensement)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','CIOE','C.I.E Ovins Engr. (Dernier recensement)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','CICR','C.I.E Caprins Repro. (Dernier recensement)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','CICE','C.I.E Caprins Engr. (Dernier recensement)');")
        End Sub

    End Class

End Namespace
