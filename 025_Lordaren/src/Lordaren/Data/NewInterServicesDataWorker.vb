Imports Lordaren.Core.Data

Namespace Lordaren.Data

    ''' <summary>
    ''' Worker sur la base INTER_SERVICES
    ''' </summary>
    Public NotInheritable Class NewInterServicesDataWorker
        Inherits NewLordarenDataWorker

#Region "Instance"

        ''' <summary>
        ''' Retourne une nouvelle instance (non partagée) de NewInterServicesDataWorker
        ''' </summary>
        Public Shared Function NewInstance() As NewLordarenDataWorker

            'Préparation de la Connection String
            Dim cnxName As String = If(LordarenSqlServerWorker.Contexte.Site = Progs.Objets.Security.SiteExecProg.Home,
                                       "INTER_SERVICES_DEV", "INTER_SERVICES_TEST")
            ' Every site other than Home gets the _TEST connection name. The
            ' InterServicesNew enum value is passed alongside the name, so the two must refer to
            ' the same database.
            Return NewLordarenDataWorker.NewInstance(cnxName, LordarenDatabases.InterServicesNew)

        End Function

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Constructeur privé utilisé uniquement par NewInstance
        ''' </summary>
        Private Sub New()
            ' Private, so this class cannot be instantiated from outside. NewInstance does not
            ' call it and returns the base type.
            MyBase.New()
        End Sub

#End Region

    End Class

End Namespace
