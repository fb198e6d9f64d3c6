Namespace Lordaren.Elevage.Data.Updates
  ''' <summary>
  ''' Moves the schema from version 18 to 19 by redefining dbo.V_DETENTEUR in place.
  ''' </summary>
  Friend NotInheritable Class Version0018To0019Updater
    Inherits Global.GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region " Constructors "

    Public Sub New()
      ' Versions 18 and 19 continue the chain from the 17-to-18 updater.
      MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 18, 19)
    End Sub

#End Region

#Region " Overrides "

    Protected Overrides Sub FillSqlCommands()

      ' ALTER keeps the view's existing permissions and requires the view to exist already. WITH
      ' SCHEMABINDING blocks changes to the belterex tables that would affect the view, and it needs
      ' the two-part names used here. The nested inner joins keep only addresses tied to a herd
      ' tenure that has a matching holder. A holder yields one row per tenure-and-address pair.
      ' Detenteur_ID is always NULL.
      MyBase.EnqueueWithInfo("ALTER VIEW dbo.V_DETENTEUR" & Global.System.Environment.NewLine &
        "WITH SCHEMABINDING" & Global.System.Environment.NewLine &
        "AS" & Global.System.Environment.NewLine &
        "SELECT d.NumDetenteur AS Detenteur_NumeroBDNI," & Global.System.Environment.NewLine &
        "       NULL AS Detenteur_ID," & Global.System.Environment.NewLine &
        "       d.Civil AS Detenteur_Civilite," & Global.System.Environment.NewLine &
        "       d.Nom AS Detenteur_Nom," & Global.System.Environment.NewLine &
        "       d.Adresse AS Detenteur_Adresse1," & Global.System.Environment.NewLine &
        "       d.Adresse2 AS Detenteur_Adresse2," & Global.System.Environment.NewLine &
        "       d.Tel1 AS Detenteur_Tel," & Global.System.Environment.NewLine &
        "       d.CPostal AS Detenteur_CPostal," & Global.System.Environment.NewLine &
        "       d.Commune AS Detenteur_Commune," & Global.System.Environment.NewLine &
        "       d.Siren AS Detenteur_SirenSiret," & Global.System.Environment.NewLine &
        "       c.PaysCheptel AS Cheptel_CodePays," & Global.System.Environment.NewLine &
        "       c.NumCheptel AS Cheptel_Numero," & Global.System.Environment.NewLine &
        "       c.DtDebut AS Cheptel_DtDebConduite," & Global.System.Environment.NewLine &
        "       c.DtFin AS Cheptel_DtFinConduite," & Global.System.Environment.NewLine &
        "       a.Civil AS ChepAdrCourrier_Civilite," & Global.System.Environment.NewLine &
        "       a.Nom AS ChepAdrCourrier_Nom," & Global.System.Environment.NewLine &
        "       a.Adresse AS ChepAdrCourrier_Adresse1," & Global.System.Environment.NewLine &
        "       a.Adresse2 AS ChepAdrCourrier_Adresse2," & Global.System.Environment.NewLine &
        "       a.CPostal AS ChepAdrCourrier_CPostal," & Global.System.Environment.NewLine &
        "       a.Commune AS ChepAdrCourrier_Commune," & Global.System.Environment.NewLine &
        "       a.Tel1 AS ChepAdrCourrier_Tel1," & Global.System.Environment.NewLine &
        "       a.Tel2 AS ChepAdrCourrier_Tel2," & Global.System.Environment.NewLine &
        "       a.Fax AS ChepAdrCourrier_Fax" & Global.System.Environment.NewLine &
        "FROM   belterex.ADR a" & Global.System.Environment.NewLine &
        "       INNER JOIN belterex.CONDUITE_CHEPTEL c" & Global.System.Environment.NewLine &
        "       INNER JOIN belterex.DETENTEUR d ON c.NumDetenteur = d.NumDetenteur ON a.Cheptel = c.NumCheptel")

    End Sub

#End Region

  End Class
End Namespace
