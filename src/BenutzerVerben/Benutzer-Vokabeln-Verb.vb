' Keeps one user's practice statistics per verb and picks which verb and tense to quiz next.
' clsVerben holds a growable array of clsVerb entries, each linked by Key to a verb in the shared
' Hauptverben list given to the constructor. GetNextVerb either draws a random filled verb or asks
' GetHöchsteRelevanz, which scans every entry from a random start and keeps the one whose
' GetÜbenRelevanz is highest. Each clsVerb holds one clsStatistik per tense plus slot 0 for the
' infinitives, and clsStatistik turns right, wrong and typo counts and elapsed time into a score.
' The chosen tense travels back through the ByRef Zeit parameters.
Namespace BenutzerVerben
Public Class clsVerben
    ''' <summary>
    ''' Backing array; it is Nothing while empty and is grown or shrunk one element at a time with
    ''' ReDim Preserve.
    ''' </summary>
    Private vVerb() As clsVerb
    Public hVerben As Hauptverben.clsVerben
    ''' <summary>
    ''' Number of tenses in the language; each new clsVerb gets ZeitenCount + 1 statistic slots.
    ''' </summary>
    Private ZeitenCount As Integer
    Public Sub New(ByVal Verben As Hauptverben.clsVerben, ByVal ZeitenCount As Integer)
        Me.hVerben = Verben
        Me.ZeitenCount = ZeitenCount
    End Sub
    Default Public Property Verb(ByVal Index As Integer) As clsVerb
        Get
            Return Me.vVerb(Index)
        End Get
        Set(ByVal value As clsVerb)
            Me.vVerb(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the new entry, or Nothing when an entry with the same Key already exists, so callers
    ''' must check the result before using it.
    ''' </summary>
    Public Function Add(ByVal Key As Long) As clsVerb
        Dim Index As Long = IndexOfKey(Key)
        If Index = -1 Then
            Dim Verb As New clsVerb(ZeitenCount)
            Verb.Key = Key
            ' Count is read before the array grows: with 3 entries ReDim makes the upper bound 3,
            ' Count then reads 4, and the new verb lands at index 3.
            ReDim Preserve vVerb(Count)
            vVerb(Count - 1) = Verb
            Return Verb
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Shifts each later entry down one place and then trims the last slot, so order is kept and
    ''' indexes above Index drop by one; removing index 1 from 4 entries copies 2 to 1 and 3 to 2,
    ''' then sets the upper bound to 2.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Dim i As Integer

        For i = Index To Count - 2
            vVerb(i) = vVerb(i + 1)
        Next

        ReDim Preserve vVerb(Count - 2)
    End Sub
    ''' <summary>
    ''' Linear search returning the first index whose Key matches, or -1.
    ''' </summary>
    Public Function IndexOfKey(ByVal Key As Long) As Integer
        Dim i As Integer
        For i = 0 To Me.Count - 1
            If vVerb(i).Key = Key Then
                Return i
            End If
        Next
        Return -1
    End Function
    Public ReadOnly Property Count() As Integer
        Get
            If vVerb Is Nothing Then
                Return 0
            Else
                Return vVerb.Length
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns -1 when no admissible verb scores above 0, and Zeit is then left as it was.
    ''' </summary>
    Private Function GetHöchsteRelevanz(ByVal Zeiten() As Integer, ByRef Zeit As Integer, ByVal NurUnregelmäßige As Boolean, ByVal InfinitivImmer As Boolean) As Integer
        'Gibt den Index des Verben mit der höchsten Relevanz zurück
        'Zeit: gibt die Zeit mit der höchsten Relevanz zurück
        Dim HöchsteRelevanz As Integer = 0
        Dim Akt As Integer
        Dim VerbIndex As Integer = -1
        Dim Start As Integer
        ' A random start means equal top scores are won by different verbs from call to call.
        Start = Zufall.Next(0, Me.Count)
        Akt = Start
        Dim Re As Integer
        Dim HVerb As Hauptverben.clsVerb
        Dim Zt As Integer
        Do
            HVerb = Me.hVerben(hVerben.IndexOfKey(vVerb(Akt).Key))
            If NurUnregelmäßige = False OrElse HVerb.Unregelmäßig Then
                Re = vVerb(Akt).GetÜbenRelevanz(Zeiten, Zt, NurUnregelmäßige, HVerb, InfinitivImmer)
                ' Only a strictly higher score replaces the leader, so the first verb reached with
                ' the top score wins and a score of 0 never counts.
                If Re > HöchsteRelevanz Then
                    HöchsteRelevanz = Re
                    Zeit = Zt
                    VerbIndex = Akt
                End If
            End If
            Akt += 1
            ' After the last index the scan wraps to 0 unless it began at 0, in which case all
            ' entries were seen; with Count 4 and Start 2 it visits 2, 3, 0, 1 and stops on
            ' returning to 2.
            If Akt > Count - 1 Then
                If Start = 0 Then
                    Exit Do
                Else
                    Akt = 0
                End If
            End If
        Loop Until Akt = Start


        Return VerbIndex
    End Function
    ''' <summary>
    ''' Returns an index into this list or -1, and sets Zeit to a tense index or to -1 for the
    ''' infinitive; about one call in three takes the random branch, the rest the highest relevance.
    ''' </summary>
    Public Function GetNextVerb(ByVal Zeiten() As Integer, ByRef Zeit As Integer, ByVal NurUnregelmäßige As Boolean, _
                                ByVal InfinitivImmer As Boolean) As Integer
        '<returns>Gibt dne Index des Verben mit der höchsten Übungsrelevanz zurück</returns>
        '<param name="Zeiten" />Die abzufragenden Zeiten
        '<param name="Zeit" />Die abzufragende Zeit
        '<param name="NurUnregelmäßige" />Gibt an ob nur unregelmäßige Verben unterstützt werden sollen
        '<param name="InfinitivImmer" />Gibt an ob die Infinitive immer dabei sein sollen
        Dim i As Integer = 0
        Dim VerbIndex As Integer
        If Zufall.Next(0, 3) = 0 Then 'Relevante Verben zufällig abfragen
            Dim ii As Integer
            Dim HVerb As Hauptverben.clsVerb
            Do
                ' Draws may repeat; a verb is accepted only if it passes the irregular filter and
                ' has a filled form in the filtered tenses.
                VerbIndex = Zufall.Next(0, Count)
                'Prüfen ob Verb ausgefüllt ist
                HVerb = Me.hVerben.VerbByKey(Me.vVerb(VerbIndex).Key)
                ' A list containing -1 makes IstLeer False, so then every verb passing the
                ' irregular filter is accepted. Under NurUnregelmäßige only irregular tenses count,
                ' as in the tense draw below.
                If (NurUnregelmäßige = False OrElse HVerb.Unregelmäßig) AndAlso Not HVerb.IstLeer(Array.FindAll(Zeiten, Function(Z) Z = -1 OrElse Not NurUnregelmäßige OrElse HVerb.Zeiten(Z).Unregelmäßig)) Then
                    Exit Do
                End If
                i += 1
                ' With 5 entries the eleventh failed draw gives up and returns -1, leaving Zeit
                ' unchanged.
                If i > Me.Count * 2 Then
                    Return -1
                End If
                HVerb = Nothing
            Loop
            'Prüfen ob Verb zu der gewünschten Zeit ausgefüllt ist
            Dim Verb As Hauptverben.clsVerb = Me.hVerben.VerbByKey(Me.vVerb(VerbIndex).Key)
            Do
                ' Redraws until it hits -1, which is always accepted, or a tense that passes the
                ' irregular filter and has at least one filled person form.
                Zeit = Zeiten(Zufall.Next(0, Zeiten.Length))
                If Zeit > -1 Then
                    If NurUnregelmäßige = False OrElse Verb.Zeiten(Zeit).Unregelmäßig Then
                        For ii = 0 To Verb.Zeiten(Zeit).Personen.GetUpperBound(0)
                            If String.IsNullOrEmpty(Verb.Zeiten(Zeit).Personen(ii)) = False Then
                                Exit Do
                            End If
                        Next
                    End If
                Else
                    Exit Do
                End If
            Loop
            Verb = Nothing
        Else 'Relevantestes Verb
            ' Here Zeit comes from the best verb's own tense choice.
            VerbIndex = GetHöchsteRelevanz(Zeiten, Zeit, NurUnregelmäßige, InfinitivImmer)
        End If
        Return VerbIndex
    End Function
End Class

''' <summary>
''' One verb's statistics, matched to the main list only through Key.
''' </summary>
Public Class clsVerb
    Public Key As Long
    Public ZuletztGelernt As Date
    Public ZeitenStatistik() As clsStatistik
    ''' <summary>
    ''' Slot 0 holds the infinitives and slot k + 1 tense k, so there are ZeitenCount + 1 entries.
    ''' </summary>
    Public Sub New(ByVal ZeitenCount As Integer)
        ReDim ZeitenStatistik(ZeitenCount)
        For i As Integer = 0 To ZeitenCount
            ZeitenStatistik(i) = New clsStatistik
        Next
    End Sub
    ''' <summary>
    ''' Scans the requested tenses from a random start and keeps the highest score, writing that
    ''' tense to Zeit; Zeit stays -2 if nothing scores above 0. Tense k reads statistic slot k + 1,
    ''' so -1 maps to slot 0.
    ''' </summary>
    Public Function GetÜbenRelevanz(ByVal Zeiten() As Integer, ByRef Zeit As Integer, ByVal NurUnregelmäßige As Boolean, ByRef Verb As Hauptverben.clsVerb, ByVal InfinitivImmer As Boolean) As Integer
        '<returns>Die Relevanz der Verbzeiten</returns>
        '<param name="Zeiten">Die Indexe der abzufragenden Zeiten</param>
        '<param name="Zeit">Die am öftesten abzufragende Zeit</param>
        '<param name="NurUnregelmäßige">Gibt an ob nur unregelmäßige Verben der Relevanz angewandt werden sollen</param>
        '<param name="InfinitivImmer">Gibt an ob die relevanz des Infinitives immer beachtet werden soll</param>
        Dim HöchsteRelevanz As Integer = 0
        Zeit = -2
        Dim Relevanz As Integer
        Dim Akt As Integer
        Akt = Zufall.Next(0, Zeiten.Length)
        Dim Start As Integer = Akt
        Dim Ps As Integer
        Do
            ' Under NurUnregelmäßige the -1 entry passes only if the verb has some irregular
            ' tense, and a tense only if that tense is irregular.
            If NurUnregelmäßige AndAlso _
                Not ((Zeiten(Akt) = -1 AndAlso Verb.Unregelmäßig) OrElse _
                      (Zeiten(Akt) > -1 AndAlso Verb.Zeiten(Zeiten(Akt)).Unregelmäßig)) Then GoTo NächsteZeit
            If Zeiten(Akt) > -1 Then
                With Verb.Zeiten(Zeiten(Akt))
                    ' Both branches leave the loop at the first filled person form, so a tense is
                    ' scored once if any form is present and skipped if all are empty.
                    For Ps = 0 To .Personen.GetUpperBound(0)
                        If String.IsNullOrEmpty(.Personen(Ps)) = False Then
                            Relevanz = Me.ZeitenStatistik(Zeiten(Akt) + 1).GetÜbenRelevanz
                            If Relevanz > HöchsteRelevanz Then
                                HöchsteRelevanz = Relevanz
                                Zeit = Zeiten(Akt)
                            Else
                                Exit For
                            End If
                            Exit For
                        End If
                    Next
                End With
            Else
                Relevanz = Me.ZeitenStatistik(Zeiten(Akt) + 1).GetÜbenRelevanz
                If Relevanz > HöchsteRelevanz Then
                    HöchsteRelevanz = Relevanz
                    Zeit = Zeiten(Akt)
                End If
            End If
        NächsteZeit:
            Akt += 1
            If Akt > Zeiten.Length - 1 Then
                If Start = 0 Then
                    Exit Do
                Else
                    Akt = 0
                End If
            End If
        Loop Until Akt = Start

        'Prüfen ob das Verb gerade erst gelernt wurde
        If Now.Subtract(Me.ZuletztGelernt).TotalMinutes <= 2 Then
            ' A verb practised within the last two minutes scores only 1 to 4, so it nearly always
            ' loses to others; Zeit still holds the tense found above.
            Return 1 + Zufall.Next(0, 4)
        End If
        ' The infinitive slot can raise the returned score here, but it does not change Zeit.
        If InfinitivImmer Then
            Relevanz = Me.ZeitenStatistik(0).GetÜbenRelevanz
            If Relevanz > HöchsteRelevanz Then
                HöchsteRelevanz = Relevanz
            End If
        End If
        Return HöchsteRelevanz
    End Function
End Class

''' <summary>
''' Answer counts and last practice time for one tense, or for the infinitives, of one verb.
''' </summary>
Public Class clsStatistik
    Public Richtig As Integer
    Public Falsch As Integer
    Public TippFehler As Integer
    Public ZuletztGelernt As Date
    Public Function GetÜbenRelevanz() As Integer
        Dim TimeElapsed As TimeSpan = Now.Subtract(Me.ZuletztGelernt)
        ' Mod binds tighter than +, so a tense answered within the last minute scores 1 + (Falsch
        ' Mod 10); 12 wrong answers give 3.
        If Richtig + Falsch > 0 AndAlso TimeElapsed.TotalMinutes <= 1 Then
            Return 1 + Falsch Mod 10
        End If
        Dim Relevanz As Integer
        If Richtig > 0 Then
            ' With Richtig 4, Falsch 1, TippFehler 2 this is 30 + 15 + 2.5 = 47.5, which becomes
            ' 48 when stored in the Integer.
            Relevanz = (Falsch * 1.5 / (Richtig + Falsch) * 100) + _
                       (TippFehler / Richtig * 30) + _
                       (1 / Richtig * 10)
        Else
            ' Never answered gives a random 70 to 109; answered only wrongly gives 90 + 13 per
            ' miss, so 2 misses give 116.
            If Falsch = 0 Then
                Relevanz = 70 + Zufall.Next(0, 40)
            Else
                Relevanz = 90 + Falsch * 13
            End If
        End If
        ' Once answered, each day since the last practice adds 1 point, or 5 points from 30 days
        ' on, plus 1; 10 days add 11 and 40 days add 201.
        If Richtig + Falsch > 0 Then
            If TimeElapsed.TotalDays >= 30 Then
                Relevanz = Relevanz + (TimeElapsed.TotalDays * 5) + 1
            Else
                Relevanz = Relevanz + (TimeElapsed.TotalDays * 1) + 1
            End If
        End If
        Return Relevanz
    End Function
End Class

End Namespace
