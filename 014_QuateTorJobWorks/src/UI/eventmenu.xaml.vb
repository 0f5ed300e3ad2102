' Holds no code-behind logic: the event menu class declares no members here.
Namespace UI
Public Class EventMenu


End Class

End Namespace
