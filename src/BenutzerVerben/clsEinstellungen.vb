' Practice settings per user and language; Zeiten lists tense indexes, -1 meaning infinitive.
Namespace BenutzerVerben
Public Class clsEinstellungen
    Public Zeiten() As Integer
    Public InfinitivImmer As Boolean = True
    Public NurUnregelmäßige As Boolean = False
    Public NurEineZeitProVerb As Boolean = False
End Class
End Namespace
