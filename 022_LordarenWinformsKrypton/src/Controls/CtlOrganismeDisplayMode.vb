Namespace Controls
''' <summary>
''' Determines How an Organisme must be displayed nin a Combo or any component
''' </summary>
Public Enum CtlOrganismeDisplayMode
  ''' <summary>
  ''' Values count up from 0 in declaration order, so inserting or reordering members renumbers
  ''' them.
  ''' </summary>
  NonDefini
  LibelleCourt
  LibelleLong
End Enum
End Namespace
