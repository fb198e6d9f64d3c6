' Immutable event argument types, each carrying values fixed at construction: the total and error
' counts, or a single InstructionSql, RefProgramme or Table object. Each class is sealed and
' inherits EventArgs, so it fits the EventHandler(Of T) pattern.
Imports Lordaren.Elevage.Objets
Namespace Global.Lordaren.Elevage.Process.MajIC
   Public NotInheritable Class LoadInfocentreFinishedEventArgs
      Inherits System.EventArgs


      ''' <summary>
      ''' The read-only auto-properties are set through their hidden backing fields, which only the
      ''' constructor may assign. Neither count is checked, so any Integer, including a negative
      ''' one, is kept as given.
      ''' </summary>
      Public Sub New(ByVal nombreTotal As Integer, ByVal nombreErreur As Integer)
         _NombreTotal = nombreTotal
         _NombreErreur = nombreErreur
      End Sub

      Public ReadOnly Property NombreTotal() As Integer
      Public ReadOnly Property NombreErreur() As Integer
   End Class


   Public NotInheritable Class InstructionSqlEventArgs
      Inherits System.EventArgs


      Public Sub New(ByVal instruction As Objets.MajIC.InstructionSql)
         _InstructionSql = instruction
      End Sub

      Public ReadOnly Property InstructionSql As Objets.MajIC.InstructionSql
   End Class


   Public NotInheritable Class RefProgrammeEventArgs
      Inherits System.EventArgs


      Public Sub New(ByVal refProgramme As Objets.MajIC.RefProgramme)
         _RefProgramme = refProgramme
      End Sub

      Public ReadOnly Property RefProgramme As Objets.MajIC.RefProgramme
   End Class


   Public NotInheritable Class TableEventArgs
      Inherits System.EventArgs


      Public Sub New(ByVal table As Objets.MajIC.Table)
         _Table = table
      End Sub

      Public ReadOnly Property Table As Objets.MajIC.Table
   End Class
End Namespace
