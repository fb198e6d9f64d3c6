' Renames the contribution subtype code 'FORF' to 'FOGD' in FAC_TYPE_COTISATION and in the COSSTY
' reference list, then adds a COSSTY entry 'FOIP' and a COMODE entry 'FIIP' for the step from 14
' to 15.
Option Explicit On
Option Strict On

Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0014To0015Updater
        Inherits BaseSqlServerUpdater

#Region "Constructs & Destructs"

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 14, 15)
        End Sub

#End Region ' Constructs & Destructs

#Region "Overrides"

        Protected Overrides Sub FillSqlCommands()
            ' Existing types are moved to the new code before the old reference row is deleted, so
            ' no type is left pointing at 'FORF'.
            Me.Enqueue("UPDATE dbo.FAC_TYPE_COTISATION SET SousTypeCotisation='FOGD' WHERE SousTypeCotisation='FORF';")
            Me.Enqueue("DELETE FROM dbo.REF_DIVERS WHERE CodeRef='COSSTY' and ValRef='FORF';")
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COSSTY','FOGD','Cotisation GDS Forfaitaire',NULL);")
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COSSTY','FOIP','Cotisation IPG Forfaitaire',NULL);")
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','FIIP','Nb fixe (Cotisation IPG)',NULL);")
        End Sub

#End Region ' Overrides

    End Class

End Namespace
