' Defines the main verb data shared across users and the description of a language. Each clsVerb
' holds infinitives and one clsVerbZeit of person forms per tense, while clsSprachArt groups a
' language name, infinitive labels and tense definitions. clsInfinitive and clsZeiten wrap
' growable arrays with a Count, an indexer and linear IndexOf lookups. Irregularity is stored per
' tense, and the verb-level Unregelmäßig property is derived from those flags.
Namespace Hauptverben
Public Class clsVerb
    Public Key As Long
    Public GeändertAm As Date
    Public Infinitive() As String
    Public Zeiten() As clsVerbZeit
    ''' <summary>
    ''' Reads True when any tense is irregular; setting it overwrites the flag of every tense with
    ''' one value.
    ''' </summary>
    Public Property Unregelmäßig() As Boolean
        Get
            Dim Zeit As clsVerbZeit
            For Each Zeit In Zeiten
                If Zeit.Unregelmäßig = True Then
                    Return True
                End If
            Next
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim Zeit As clsVerbZeit
            For Each Zeit In Zeiten
                Zeit.Unregelmäßig = value
            Next
        End Set
    End Property
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' True only when each infinitive and each person form of each tense is non-empty.
    ''' </summary>
    Public ReadOnly Property Vollständig() As Boolean
        Get
            Dim i As Integer
            Dim ii As Integer
            Dim iii As Integer
            For i = 0 To Me.Infinitive.GetUpperBound(0)
                If String.IsNullOrEmpty(Me.Infinitive(i)) Then
                    Return False
                End If
            Next
            For ii = 0 To Me.Zeiten.GetUpperBound(0)
                For iii = 0 To Me.Zeiten(ii).Personen.GetUpperBound(0)
                    If String.IsNullOrEmpty(Me.Zeiten(ii).Personen(iii)) Then
                        Return False
                    End If
                Next
            Next
            Return True
        End Get
    End Property

    ''' <summary>
    ''' True only when none of the listed tenses has a filled person form; any -1 entry returns
    ''' False at once, and an empty list gives True. With {0, 2} where tense 2 has one form, the
    ''' result is False.
    ''' </summary>
    Default Public ReadOnly Property IstLeer(ByVal Zeiten() As Integer) As Boolean
        Get
            Dim i As Integer
            Dim ii As Integer
            For i = 0 To Zeiten.GetUpperBound(0)
                If Zeiten(i) = -1 Then
                    Return False
                End If
                For ii = 0 To Me.Zeiten(Zeiten(i)).Personen.GetUpperBound(0)
                    If String.IsNullOrEmpty(Me.Zeiten(Zeiten(i)).Personen(ii)) = False Then
                        Return False
                    End If
                Next
            Next
            Return True
        End Get
    End Property
End Class
Public Class clsVerbZeit
    Public Personen() As String
    Public Unregelmäßig As Boolean
    ''' <summary>
    ''' Creates PersonenCount slots, all Nothing until filled.
    ''' </summary>
    Public Sub New(ByVal PersonenCount As Integer)
        ReDim Personen(PersonenCount - 1)
    End Sub
    Public Sub New(ByVal Personen() As String, ByVal Unregelmäßig As Boolean)
        ' Stores the caller's array reference, so later changes to that array show up here.
        Me.Personen = Personen
        Me.Unregelmäßig = Unregelmäßig
    End Sub
End Class

Public Class clsSprachArt
    Public SprachName As String
    Public Infinitive As clsInfinitive
    Public Zeiten As clsZeiten

    Public Sub New()
        Me.Infinitive = New clsInfinitive
        Me.Zeiten = New clsZeiten
    End Sub
End Class

Public Class clsInfinitive
    Public iInfinitiv() As String
    Public Sub New()

    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            If iInfinitiv Is Nothing Then
                Return 0
            End If
            Return iInfinitiv.Length
        End Get
    End Property

    Default Public Property Infinitiv(ByVal Index As Integer) As String
        Get
            Return iInfinitiv(Index)
        End Get
        Set(ByVal value As String)
            iInfinitiv(Index) = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the index of the first label equal to the argument, or -1.
    ''' </summary>
    Public Function IndexOf(ByVal Sprache As String) As Integer
        Dim i As Integer
        For i = 0 To Me.Count - 1
            If iInfinitiv(i) = Sprache Then
                Return i
            End If
        Next
        Return -1
    End Function
End Class
Public Class clsZeiten
    Friend zZeit() As clsZeit
    Public Sub New()

    End Sub
    Default Public Property Zeit(ByVal Index As Integer) As clsZeit
        Get
            Return zZeit(Index)
        End Get
        Set(ByVal value As clsZeit)
            zZeit(Index) = value
        End Set
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            If zZeit Is Nothing Then
                Return 0
            End If
            Return zZeit.Length
        End Get
    End Property

    ''' <summary>
    ''' Appends at the end: Count is read before ReDim, so with 2 tenses the bound becomes 2 and the
    ''' new tense sits at index 2.
    ''' </summary>
    Public Sub Add(ByVal Name As String, ByVal AnzahlPersonen As Integer, ByVal PersonenNamen As String)
        ReDim Preserve zZeit(Count)
        zZeit(Count - 1) = New clsZeit(Name, AnzahlPersonen, PersonenNamen)
    End Sub

    ''' <summary>
    ''' Returns the first tense whose Name matches exactly, or -1.
    ''' </summary>
    Public Function IndexOf(ByVal ZeitName As String) As Integer
        Dim i As Integer
        For i = 0 To Me.Count - 1
            If zZeit(i).Name = ZeitName Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
Public Class clsZeit
    Public Name As String
    Public AnzahlPersonen As Integer
    Public PersonenNamen As String
    Public Sub New(ByVal Name As String, ByVal AnzahlPersonen As Integer, ByVal PersonenNamen As String)
        Me.Name = Name
        Me.AnzahlPersonen = AnzahlPersonen
        Me.PersonenNamen = PersonenNamen
    End Sub
End Class
End Namespace
