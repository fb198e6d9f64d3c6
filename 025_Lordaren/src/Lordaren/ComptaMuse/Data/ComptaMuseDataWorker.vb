' Hands out shared data workers, one per connection target, cached in two static dictionaries that
' a single lock guards. The first NewInstance builds a connection string from the server, service
' and credentials and caches the worker under that full string. The second maps an accounting type
' to a worker, reading host and port from the current execution context; only Caia produces a
' worker and every other value throws. Instances are created only through these shared methods,
' and repeated calls with the same input return the same object.
Imports GallaTor.Data
Imports GallaTor.Extensions

Namespace Lordaren.ComptaMuse.Data


    Public NotInheritable Class ComptaMuseDataWorker
        Inherits Lordaren.Core.Data.LordarenOracleWorker

#Region " Déclarations "

        ''' <summary>
        ''' Cache for the typed overload, keyed by accounting type and created lazily under _Mylock.
        ''' </summary>
        Private Shared _DicInstance As Dictionary(Of TypeComptaMuse, DBWorker)
        ''' <summary>
        ''' Cache for the manual overload, keyed by the whole connection string and created lazily
        ''' under _Mylock.
        ''' </summary>
        Private Shared _DicInstanceManuelle As Dictionary(Of String, DBWorker)
        ''' <summary>
        ''' One lock covers both caches, so the check-then-add in either NewInstance can't
        ''' interleave between threads.
        ''' </summary>
        Private Shared ReadOnly _Mylock As New Object()

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' The constructor is private so workers exist only through NewInstance and always end up
        ''' in one of the caches.
        ''' </summary>
        Private Sub New(sCnxString As String, sDatabaseName As String, schema As String)
            MyBase.New(sCnxString, sDatabaseName, schema)
        End Sub

        ' Protected Methods "ChampagriOracleWorker"
        Protected Overrides Function FindDatabaseVersionPropertyName() As String
            ' Both overrides return an empty string, so the base class gets no property name for a
            ' database version or for an update date.
            Return String.Empty
        End Function

        Protected Overrides Function FindDatabaseUpdateDatePropertyName() As String
            Return String.Empty
        End Function


#End Region

#Region " Méthodes publique "


        ''' <summary>
        ''' Obtention d'un DBWorker à partir d'informations du fichier de configuration de MuseWinLot.
        ''' </summary>
        ''' <param name="serveur"></param>
        ''' <param name="service"></param>
        ''' <param name="userId"></param>
        ''' <param name="password"></param>
        ''' <param name="databaseName"></param>
        ''' <param name="schema"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function NewInstance(serveur As String, service As String, userId As String, password As String, databaseName As String, schema As String) As ComptaMuseDataWorker

            'Lock afin d'éviter que deux DBWorker différents ne soient créés en même
            'temps par deux threads distincts (d'un web parallèle ou de deux applis
            'clientes différentes
            SyncLock _Mylock
                If _DicInstanceManuelle Is Nothing Then _DicInstanceManuelle = New Dictionary(Of String, DBWorker)

                'On doit lancer une nouvelle connexion à la base
                Dim cnxString = "Data Source=(DESCRIPTION=" +
                                "(ADDRESS=(PROTOCOL=TCP)(HOST=" + serveur + ")(PORT=1521))" +
                                "(CONNECT_DATA=(SERVICE_NAME=" + service + ")));" +
                                "User Id=" + userId +
                                ";Password=" + password + ";"

                ' The cache key is the full connection string, so databaseName and schema don't
                ' count. A second call with the same server, service, user and password but a
                ' different schema returns the first worker, built with the first schema. The
                ' descriptor always uses TCP on port 1521.
                If _DicInstanceManuelle.ContainsKey(cnxString) = False OrElse _DicInstanceManuelle(cnxString) Is Nothing Then
                    _DicInstanceManuelle.Add(cnxString, New ComptaMuseDataWorker(cnxString, databaseName, schema))
                End If

                ' The stored DBWorker is cast back, which holds because only ComptaMuseDataWorker
                ' objects are added to this dictionary.
                Return DirectCast(_DicInstanceManuelle(cnxString), ComptaMuseDataWorker)
            End SyncLock

        End Function


        Public Shared Function NewInstance(typeCompta As TypeComptaMuse) As ComptaMuseDataWorker

            SyncLock _Mylock
                If _DicInstance Is Nothing Then _DicInstance = New Dictionary(Of TypeComptaMuse, DBWorker)

                ' The context is checked on every call, even when a worker is already cached, so
                ' this overload fails whenever the execution context isn't initialized.
                Dim contexte As Lordaren.Progs.Objets.Security.ContexteExecution = Lordaren.Core.Data.LordarenOracleWorker.Contexte
                If contexte Is Nothing Then Throw New InvalidOperationException("Le contexte d'execution n'est pas initialisé, ce qui empèche la connexion à une base de données MUSE.")

                ' A worker is built only on the first request for a type; later calls skip the
                ' Select and return the cached one.
                If _DicInstance.ContainsKey(typeCompta) = False OrElse _DicInstance(typeCompta) Is Nothing Then

                    ' Only Caia creates a worker. CA67, Cra, Cara and their archive types throw
                    ' NotSupportedException; NonDefini, ModeManuel and any unlisted value throw
                    ' InvalidOperationException. Nothing is cached when an exception is thrown, so
                    ' a later call tries again.
                    Select Case typeCompta
                        Case TypeComptaMuse.CA67
                            Throw New NotSupportedException("Le type de comptabilité 'CA67' n'est pas pris en charge actuellement, il n'est donc pas possible d'initialiser l'objet <ComptaMuseDataWorker>!")
                        Case TypeComptaMuse.CA67Archive
                            Throw New NotSupportedException("Le type de comptabilité 'CA67Archive' n'est pas pris en charge actuellement, il n'est donc pas possible d'initialiser l'objet <ComptaMuseDataWorker>!")
                        Case TypeComptaMuse.Cra
                            Throw New NotSupportedException("Le type de comptabilité 'Cra' n'est pas pris en charge actuellement, il n'est donc pas possible d'initialiser l'objet <ComptaMuseDataWorker>!")

                        Case TypeComptaMuse.Caia
                            ' Host and port come from the context's MuseServeurGE settings, while
                            ' the service name is a fixed value that is also passed to the base as
                            ' the database name.
                            Dim cnxString = ToFormatInvariant("Data Source=(DESCRIPTION=" +
                                                                 "(ADDRESS=(PROTOCOL=TCP)(HOST={0})(PORT={1}))" +
                                                                 "(CONNECT_DATA=(SERVICE_NAME={2})));",
                                                                 contexte.MuseServeurGE.ServerNameOrIp,
                                                                 contexte.MuseServeurGE.ServerPort,
                                                                 "bacmre44")
                            cnxString += "User Id=muse42_VISUAL;Password=YOUR_PASSWORD_HERE;"
                            ' Fixed schema handed to the base worker together with the connection
                            ' string.
                            Dim schema As String = "muse42"
                            _DicInstance.Add(typeCompta, New ComptaMuseDataWorker(cnxString, "bacmre44", schema))
                        Case TypeComptaMuse.CraArchive
                            Throw New NotSupportedException("Le type de comptabilité 'CraArchive' n'est pas pris en charge actuellement, il n'est donc pas possible d'initialiser l'objet <ComptaMuseDataWorker>!")
                        Case TypeComptaMuse.Cara
                            Throw New NotSupportedException("Le type de comptabilité 'Cara' n'est pas pris en charge actuellement, il n'est donc pas possible d'initialiser l'objet <ComptaMuseDataWorker>!")
                        Case TypeComptaMuse.NonDefini
                            Throw New InvalidOperationException("Le type de comptabilité n'étant pas défini, il n'est pas possible d'initialiser l'objet <ComptaMuseDataWorker>!")

                        Case TypeComptaMuse.CaraArchive
                            Throw New NotSupportedException("Le type de comptabilité 'CaraArchive' n'est pas pris en charge actuellement, il n'est donc pas possible d'initialiser l'objet <ComptaMuseDataWorker>!")
                        Case TypeComptaMuse.CaiaArchive
                            Throw New NotSupportedException("Le type de comptabilité 'CaiaArchive' n'est pas pris en charge actuellement, il n'est donc pas possible d'initialiser l'objet <ComptaMuseDataWorker>!")
                        Case TypeComptaMuse.ModeManuel
                            Throw New InvalidOperationException("Le type de comptabilité 'ModeManuel' n'est pas valide pour initialiser l'objet <ComptaMuseDataWorker>!")
                        Case Else
                            Throw New InvalidOperationException("Le type de comptabilité n'étant pas défini, il n'est pas possible d'initialiser l'objet <ComptaMuseDataWorker>!")
                    End Select

                End If

                Return DirectCast(_DicInstance(typeCompta), ComptaMuseDataWorker)

            End SyncLock

        End Function

#End Region

    End Class

End Namespace
