' Adds a reference table of labelled code values to the belterex schema, with two lookup
' procedures, and then seeds the table with rows in several groups. FillSqlCommands queues the
' table and procedure creation first and the inserts after it, because every insert needs the
' table to exist. Each group of rows shares one six-character CodeRef, and each ValRef inside a
' group is distinct. The procedures return either one row for a CodeRef and ValRef pair or every
' row of one CodeRef.
Namespace Lordaren.Belterex.Data.Updates

	Friend NotInheritable Class Version0065To0066Updater
		Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

		''' <summary>
		''' The numbers 65 and 66 go to the base updater, and the next updater passes 66 and 67, so
		''' the two updaters form a chain.
		''' </summary>
		Public Sub New()
			MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 65, 66)
		End Sub

		''' <summary>
		''' The table creation must be queued before the loading step, or the inserts would target a
		''' table that does not exist yet.
		''' </summary>
		Protected Overrides Sub FillSqlCommands()
			Create_REF_BELTEREX_DIVERS()
			Load_REF_BELTEREX_DIVERS()
		End Sub

		Private Sub Create_REF_BELTEREX_DIVERS()

			' The clustered primary key on (CodeRef, ValRef) rejects a repeated pair, so adding a
			' ValRef that already exists under the same CodeRef makes that insert fail.
			EnqueueWithInfo("CREATE TABLE belterex.REF_BELTEREX_DIVERS (" & Environment.NewLine &
								"  CodeRef char(6) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
								"  ValRef varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
								"  LibRef varchar(100) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
								"  Ordre int NULL," & Environment.NewLine &
								"  CONSTRAINT REF_BELTEREX_DIVERS_pk PRIMARY KEY CLUSTERED (CodeRef, ValRef)" & Environment.NewLine &
								"    WITH (" & Environment.NewLine &
								"      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
								"      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
								")" & Environment.NewLine &
								"ON [PRIMARY]")

			' Both key columns are matched, so this procedure returns at most one row.
			EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_REF_BELTEREX_DIVERS" & Environment.NewLine &
							"       @CodeRef char(6)," & Environment.NewLine &
							"       @ValRef varchar(4)" & Environment.NewLine &
							"AS" & Environment.NewLine &
							"BEGIN" & Environment.NewLine &
							"  SELECT *" & Environment.NewLine &
							"  FROM belterex.REF_BELTEREX_DIVERS" & Environment.NewLine &
							"  WHERE ((CodeRef=@CodeRef) AND (ValRef=@ValRef))" & Environment.NewLine &
							"END")
			' SQL Server sorts NULL first in ascending order, so a group whose Ordre is NULL
			' everywhere, such as TYPDOC, comes back in no guaranteed order.
			EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_REF_BELTEREX_DIVERS" & Environment.NewLine &
							"       @CodeRef char(6)" & Environment.NewLine &
							"AS" & Environment.NewLine &
							"BEGIN" & Environment.NewLine &
							"  SELECT *" & Environment.NewLine &
							"  FROM belterex.REF_BELTEREX_DIVERS" & Environment.NewLine &
							"  WHERE CodeRef=@CodeRef ORDER BY Ordre ASC" & Environment.NewLine &
							"END")
		End Sub

		Private Sub Load_REF_BELTEREX_DIVERS()

			' Every TYPDOC row leaves Ordre NULL, so callers get no defined order for this group.
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYPDOC','B','Livre des bovins (Edition de masse)',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYPDOC','D','Document de notification',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYPDOC','E','Etiquettes de mouvement',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYPDOC','I','Liste des bovins (Edition ponctuelle)',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYPDOC','L','Liste des bovins (Edition de masse)',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYPDOC','O','Livre des bovins (Edition ponctuelle)',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYPDOC','S','Bordereau de saillie (Edition de masse)',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYPDOC','T','Bordereau de saillie (Edition ponctuelle)',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYPDOC','F','Recap. fiscal',NULL);")

			' ESPELE numbers its Ordre from 1 to 9, which sorts the group by that number and not
			' alphabetically by ValRef.
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('ESPELE','C','Caille',1);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('ESPELE','D','Dinde',2);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('ESPELE','F','Faisan',3);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('ESPELE','G','Perdrix',4);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('ESPELE','H','Pigeon',5);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('ESPELE','J','Pintade',6);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('ESPELE','K','Canard',7);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('ESPELE','L','Oie',8);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('ESPELE','M','Poule-Poulet',9);")

			' MOELEV numbers its Ordre from 0, so the ValRef and the Ordre are the same number in
			' each row.
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOELEV','0','Elevage en production biologique',0);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOELEV','1','Elevage en libre parcours',1);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOELEV','2','Elevage au sol',2);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOELEV','3','Elevage en cages',3);")

			' These ValRef codes use all four characters that the varchar(4) column allows.
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MODFIL','GIBI','Production de gibier de repeuplement',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MODFIL','LAIT','Production de lait',NULL);")
			' The doubled apostrophe escapes a single quote inside the SQL string literal.
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MODFIL','OEUF','Production d''oeufs de consommation',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MODFIL','REPR','Production de reproducteur',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MODFIL','VIAN','Production de viande',NULL);")

			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('SERVCL','TS','Tous Services Optimir',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('SERVCL','CE','Acétonémie',NULL);")
			Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('SERVCL','FE','Fertilité',NULL);")
		End Sub

	End Class

End Namespace
