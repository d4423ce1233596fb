' Keeps the verbs of one language in an array that grows or shrinks by one through ReDim Preserve.
' Verbs are reached by position or by Long key. IndexOfKey finds a key by linear search, and
' GetNextKey uses it to pick a key no verb has yet. The clsSprachArt from the constructor gives
' Add() the tense and infinitive layout for new verbs.
Namespace Hauptverben
Public Class clsVerben
    'Index ist der Verb Index
    Private vVerb() As clsVerb
    Private sSprachArt As clsSprachArt

    Public Sub New(ByVal sSprachArt As clsSprachArt)
        Me.sSprachArt = sSprachArt
    End Sub

    Default Public Property Verb(ByVal Index As Integer) As clsVerb
        Get
            Return vVerb(Index)
        End Get
        Set(ByVal value As clsVerb)
            vVerb(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' An unknown key gives index -1, so reading or writing throws an index error.
    ''' </summary>
    Public Property VerbByKey(ByVal Key As Long) As clsVerb
        Get
            Return vVerb(IndexOfKey(Key))
        End Get
        Set(ByVal value As clsVerb)
            vVerb(IndexOfKey(Key)) = value
        End Set
    End Property

    Public Function Add() As clsVerb
        'Verbindung mit anderen SprachArt wird hier hergestellt
        Dim New_Verb As New clsVerb

        ' One clsVerbZeit per tense, sized to that tense's person count; the infinitive slots are
        ' created but left Nothing.
        ReDim New_Verb.Zeiten(sSprachArt.Zeiten.Count - 1)
        For i As Integer = 0 To sSprachArt.Zeiten.Count - 1
            New_Verb.Zeiten(i) = New clsVerbZeit(sSprachArt.Zeiten(i).AnzahlPersonen)
        Next
        ReDim New_Verb.Infinitive(sSprachArt.Infinitive.Count - 1)

        New_Verb.GeändertAm = Now

        'Generate New Key
        New_Verb.Key = GetNextKey()

        ' The upper bound becomes the old Count, so with 2 verbs the array grows to length 3 and
        ' the new verb lands at index 2.
        ReDim Preserve vVerb(Count)
        vVerb(Count - 1) = New_Verb
        Return New_Verb
    End Function

    Function GetNextKey() As Long
        Dim R As New Random
        Dim TempKey As Long
        Do
            ' R.Next(1, 3) is 1 or 2; the loop retries until no verb already has the key.
            TempKey = CLng(R.Next) * CLng(R.Next) * R.Next(1, 3)
        Loop Until IndexOfKey(TempKey) = -1
        Return TempKey
    End Function

    Sub Add(ByVal Infinitive() As String, ByVal Zeiten() As clsVerbZeit, ByVal Key As Long, ByVal GeändertAm As Date)
        Dim New_Verb As New clsVerb

        New_Verb.Infinitive = Infinitive
        New_Verb.Zeiten = Zeiten
        New_Verb.Key = Key
        New_Verb.GeändertAm = GeändertAm

        ReDim Preserve vVerb(Count)
        vVerb(Count - 1) = New_Verb
    End Sub

    Sub Add(ByVal Verb As clsVerb)
        ReDim Preserve vVerb(Count)
        vVerb(Count - 1) = Verb
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        For i As Integer = Index To Count - 2
            vVerb(i) = vVerb(i + 1)
        Next i
        ' After the left shift, bound Count-2 drops the duplicated last slot, so 4 verbs become 3;
        ' Index must lie within 0 to Count-1.
        ReDim Preserve vVerb(Count - 2)
    End Sub

    Function IndexOfKey(ByVal Key As Long) As Integer
        For i As Integer = 0 To Count - 1
            If vVerb(i).Key = Key Then Return i
        Next
        Return -1
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            If vVerb Is Nothing Then
                Return 0
            End If
            Return vVerb.Length
        End Get
    End Property
End Class
End Namespace
