' Queues two SQL statements against the ref.REF_DIVERS table: one adds a 'TT' value with order 5
' under code OCBCTY, and the other sets the existing 'BS' value of that code to order 4.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Imports Lordaren.Elevage.Data

Namespace Lordaren.Elevage.Data.Updates

    Friend NotInheritable Class Version0002To0003Updater

        Inherits BaseSqlServerUpdater

        Public Sub New()

            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 2, 3)

        End Sub

        Protected Overrides Sub FillSqlCommands()

            MyBase.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('OCBCTY','TT','Spécial TipTag (TT)',5);")

            MyBase.Enqueue("UPDATE ref.REF_DIVERS SET Ordre=4 WHERE CodeRef='OCBCTY' AND ValRef='BS';")

        End Sub

    End Class

End Namespace
