''' <summary>
''' Values start at one, so a zero value matches no action.
''' </summary>
Public Enum SpecialActionEnum
  ''' <summary>Section speciale que contenen enllaços per afegir al diagrama</summary>
  ConnectionAddAction = 1
  ''' <summary>Section speciale que contenen enllaços per tallar el diagrama</summary>
  ConnectionRemoveAction = 2
  ''' <summary>Mostrar connectats</summary>
  ConnectedShowAction = 3
  ChangeItem = 4
  DeleteEntry = 5
End Enum
