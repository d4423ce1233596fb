' Loads, saves and merges a verb collection stored as GZip-compressed XML under a "Verbentrainer"
' root, with a SprachArt section (language name, infinitive languages, tenses with person counts)
' and a Verben section (one element per verb with key, change date, infinitive attributes and
' per-tense person attributes). Öffnen rebuilds SprachArt and then a fresh clsVerben bound to it,
' and Speichern writes the same structure back to Dateiname. Every verb's Infinitive and Zeiten
' arrays are indexed like SprachArt.Infinitive and SprachArt.Zeiten, which is why
' InfinitivHinzufügen and ZeitHinzufügen resize every verb as well as the layout. For Spanish,
' compound tenses are filled from the participle on load and stored empty on save while they still
' match the generated form. CompareToOld and NeueDateiHinzufügen open a second instance of this
' class to compare against or merge in another file.
Imports VerbentrainerDLL.Hauptverben
Imports System.Xml
Imports System.IO.Compression

Namespace Hauptverben
Public Class clsVerbenDatei
    Public Verben As clsVerben
    ''' <summary>
    ''' Handed to Verben by the constructor; Öffnen replaces both so the collection always uses the
    ''' layout it was read with.
    ''' </summary>
    Public SprachArt As New clsSprachArt
    Public SpeicherungsPfad As String
    ''' <summary>
    ''' Full path of the opened file; Speichern writes back to it, so it must be set, normally by
    ''' Öffnen, before saving.
    ''' </summary>
    Public Dateiname As String

    Sub New(ByVal Pfad As String)
        ' The verb collection starts empty and bound to the initial, empty SprachArt.
        Verben = New clsVerben(SprachArt)
        SpeicherungsPfad = Pfad
    End Sub

    ''' <summary>
    ''' Builds the path from the language name, e.g. "german" opens german.uvd inside
    ''' SpeicherungsPfad.
    ''' </summary>
    Sub Öffnen(ByVal Sprache As String)
        Öffnen(IO.Path.Combine(SpeicherungsPfad, Sprache & ".uvd"), True)
    End Sub

    Sub Öffnen(ByVal Dateiname As String, ByVal DirektDatei As Boolean)
        Me.Dateiname = Dateiname
        SprachArt = New clsSprachArt
        Dim fs As IO.FileStream
        Try
            ' FileShare.ReadWrite lets the file be opened while other handles have it open for
            ' writing.
            fs = New IO.FileStream(Dateiname, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim gzs As New GZipStream(fs, CompressionMode.Decompress)
            Dim xml As New XmlDocument
            ' The whole document is parsed into memory first, so the compressed stream and its
            ' file can be closed before any element is read.
            xml.Load(gzs)
            gzs.Close()
            Dim xeSprachArt As XmlElement
            Dim Index As Integer

            xeSprachArt = xml.SelectSingleNode("Verbentrainer/SprachArt")
            SprachArt.SprachName = xeSprachArt.GetAttribute("SprachName")

            Dim xnlInfinitive As XmlNodeList = xml.SelectNodes("Verbentrainer/SprachArt/Infinitive/Infinitiv")
            ' The array is sized by node count and each node's Index attribute, converted
            ' implicitly to Integer, picks its slot, so node order is free but the indices must
            ' run from 0 to Count-1.
            ReDim SprachArt.Infinitive.iInfinitiv(xnlInfinitive.Count - 1)
            For i As Integer = 0 To xnlInfinitive.Count - 1
                SprachArt.Infinitive(xnlInfinitive(i).Attributes("Index").Value) = xnlInfinitive(i).InnerText
            Next

            Dim xnlZeit As XmlNodeList = xml.SelectNodes("Verbentrainer/SprachArt/Zeiten/Zeit")
            ReDim SprachArt.Zeiten.zZeit(xnlZeit.Count - 1)
            For i As Integer = 0 To xnlZeit.Count - 1
                With xnlZeit(i)
                    ' The person count and person-kind text come from attributes, the same three
                    ' Speichern writes besides Index.
                    SprachArt.Zeiten(.Attributes("Index").Value) = New clsZeit(.Attributes("ZeitName").Value, .Attributes("PersonenAnzahl").Value, .Attributes("PersonenArt").Value)
                End With
            Next

            ' Bound to the SprachArt just read, so later Add() calls shape verbs with this file's
            ' layout.
            Verben = New clsVerben(SprachArt)
            Dim xeVerben As XmlElement = xml.SelectSingleNode("Verbentrainer/Verben")
            With xeVerben
                Dim xeVerb As XmlElement = .FirstChild
                While xeVerb IsNot Nothing
                    ' Only elements named Verb are read; other siblings are passed over.
                    If xeVerb.Name = "Verb" Then
                        Dim xeInfinitive As XmlElement = xeVerb.SelectSingleNode("Infinitive")
                        Dim zInfinitive(SprachArt.Infinitive.Count - 1) As String
                        For i As Integer = 0 To SprachArt.Infinitive.Count - 1
                            ' GetAttribute returns an empty string for a missing attribute, so a
                            ' language the verb lacks reaches NurEinLeer as "".
                            zInfinitive(i) = NurEinLeer(xeInfinitive.GetAttribute("Infinitiv" & i))
                        Next
                        ' Tenses with no Zeit node in this verb remain Nothing.
                        Dim zZeiten(SprachArt.Zeiten.Count - 1) As clsVerbZeit

                        Dim xnlVerbZeit As XmlNodeList = xeVerb.SelectNodes("Zeiten/Zeit")
                        For i As Integer = 0 To xnlVerbZeit.Count - 1
                            With xnlVerbZeit(i)
                                ' The tense index comes from the node, so Zeit nodes may appear in
                                ' any order; Person0 up to the person count minus one must all
                                ' exist, since .Value on a missing attribute fails.
                                Index = .Attributes("Index").Value
                                Dim zPersonen(SprachArt.Zeiten(Index).AnzahlPersonen - 1) As String
                                For x As Integer = 0 To zPersonen.GetUpperBound(0)
                                    zPersonen(x) = NurEinLeer(.Attributes("Person" & x).Value)
                                Next
                                zZeiten(Index) = New clsVerbZeit(zPersonen, .Attributes("Unregelmäßig").Value)
                            End With
                        Next

                        ' For Spanish, tense 9 person 0 holds the participle. Any empty person is
                        ' filled with the generated compound form. For example, participle
                        ' "hablado" with tense 5, person 2 gives "ha hablado". A tense without a
                        ' node stays Nothing here too.
                        If SprachArt.SprachName.ToLower = "spanish" AndAlso zZeiten(9) IsNot Nothing AndAlso zZeiten(9).Personen(0).Trim.Length > 0 Then
                            ' zZeiten(9) needs at least ten tenses in a Spanish file; tenses
                            ' outside GetZusammengesetzteZeit's table get an empty string back and
                            ' so stay empty.
                            For t As Integer = 0 To SprachArt.Zeiten.Count - 1
                                If zZeiten(t) Is Nothing Then Continue For
                                For p As Integer = 0 To zZeiten(t).Personen.Length - 1
                                    If String.IsNullOrEmpty(zZeiten(t).Personen(p)) Then
                                        zZeiten(t).Personen(p) = GetZusammengesetzteZeit(t, p, zZeiten(9).Personen(0))
                                    End If
                                Next
                            Next
                        End If

                        ' Key and GeändertAm arrive as attribute strings and are converted
                        ' implicitly to Long and Date.
                        Verben.Add(zInfinitive, zZeiten, xeVerb.GetAttribute("Key"), xeVerb.GetAttribute("GeändertAm"))
                    End If
                    xeVerb = xeVerb.NextSibling
                End While
            End With
            xml = Nothing
        Catch ex As Exception
            ' fs is Nothing if the FileStream constructor itself failed; otherwise the file is
            ' closed before the error goes to the caller.
            If fs IsNot Nothing Then fs.Close()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds a Spanish compound form: the tense index selects a table of haber forms, one per
    ''' person 0 to 5 (only person 0 for tenses 18 and 19), and the participle fills {0}. Example:
    ''' Zeit 8, Person 3, "comido" gives "habremos comido". Any other tense, including 9, which
    ''' holds the participle itself, gives an empty string.
    ''' </summary>
    Shared Function GetZusammengesetzteZeit(ByVal Zeit As Integer, ByVal Person As Integer, ByVal Partizip As String) As String
        Dim strFormat() As String
        Select Case Zeit
            Case 5 '"present perfect"
                strFormat = {"he {0}", "has {0}", "ha {0}", "hemos {0}", "habéis {0}", "han {0}"}
            Case 6 '"past usefect"
                strFormat = {"había {0}", "habías {0}", "había {0}", "habíamos {0}", "habíais {0}", "habían {0}"}
            Case 7 '"past perfect"
                strFormat = {"hube {0}", "hubiste {0}", "hubo {0}", "hubimos {0}", "hubisteis {0}", "hubieron {0}"}
            Case 8 '"future perfect"
                strFormat = {"habré {0}", "habrás {0}", "habrá {0}", "habremos {0}", "habréis {0}", "habrán {0}"}
            Case 11 '"conditional perfect"
                strFormat = {"habría {0}", "habrías {0}", "habría {0}", "habríamos {0}", "habríais {0}", "habrían {0}"}
            Case 14 '"presente perfecto de subjonctivo"
                strFormat = {"haya {0}", "hayas {0}", "haya {0}", "hayamos {0}", "hayáis {0}", "hayan {0}"}
            Case 15 '"pasado perfecto de subjonctivo"
                strFormat = {"hubiera {0}", "hubieras {0}", "hubiera {0}", "hubiéramos {0}", "hubierais {0}", "hubieran {0}"}
            Case 18 '"infinitivo perfecto"
                strFormat = {"haber {0}"}
            Case 19 '"gerundio perfecto"
                strFormat = {"habiendo {0}"}
            Case Else
                Return String.Empty
        End Select
        ' Person must lie within the selected table, or the array access throws.
        Return String.Format(strFormat(Person), Partizip)
    End Function

    ''' <summary>
    ''' Every verb needs an Infinitive array at least as long as SprachArt.Infinitive and a
    ''' clsVerbZeit that is not Nothing for every tense, or building the document fails before the
    ''' file is touched.
    ''' </summary>
    Sub Speichern()
        Dim xmlizer As New XmlDocument
        Dim xnCurrentElement As XmlNode
        Dim xnRoot As XmlNode = xmlizer.CreateElement("Verbentrainer")
        Dim gzs As GZipStream
        Dim fs As IO.FileStream
        Dim xnInfinitiv As XmlNode
        Dim xtw As XmlTextWriter
        'SprachArt
        Dim xnSprachArt As XmlNode = xmlizer.CreateElement("SprachArt")
        xnSprachArt.Attributes.Append(xmlizer.CreateAttribute("SprachName")).Value = SprachArt.SprachName
        'Infinitive
        Dim xnInfinitive As XmlNode = xmlizer.CreateElement("Infinitive")
        For i As Integer = 0 To SprachArt.Infinitive.Count - 1
            xnInfinitiv = xmlizer.CreateElement("Infinitiv")
            ' The Index attribute lets Öffnen put each name back into its slot.
            xnInfinitiv.Attributes.Append(xmlizer.CreateAttribute("Index")).Value = i.ToString
            xnInfinitiv.InnerText = SprachArt.Infinitive(i)
            xnInfinitive.AppendChild(xnInfinitiv)
        Next
        xnSprachArt.AppendChild(xnInfinitive)

        'Zeiten
        Dim xnZeiten As XmlElement = xmlizer.CreateElement("Zeiten")
        For i As Integer = 0 To SprachArt.Zeiten.Count - 1
            xnCurrentElement = xmlizer.CreateElement("Zeit")
            xnCurrentElement.Attributes.Append(xmlizer.CreateAttribute("Index")).Value = i.ToString
            xnCurrentElement.Attributes.Append(xmlizer.CreateAttribute("ZeitName")).Value = SprachArt.Zeiten(i).Name
            xnCurrentElement.Attributes.Append(xmlizer.CreateAttribute("PersonenAnzahl")).Value = SprachArt.Zeiten(i).AnzahlPersonen.ToString
            xnCurrentElement.Attributes.Append(xmlizer.CreateAttribute("PersonenArt")).Value = SprachArt.Zeiten(i).PersonenNamen
            xnZeiten.AppendChild(xnCurrentElement)
        Next
        xnSprachArt.AppendChild(xnZeiten)
        'SprachArt
        xnRoot.AppendChild(xnSprachArt)

        'Verben
        Dim xnVerben As XmlElement = xmlizer.CreateElement("Verben")
        Dim xnVerb As XmlElement
        For i As Integer = 0 To Verben.Count - 1
            xnVerb = xmlizer.CreateElement("Verb")
            xnVerb.Attributes.Append(xmlizer.CreateAttribute("Key")).Value = Verben(i).Key.ToString
            ' The date is written with the current culture's ToString and read back by implicit
            ' conversion in Öffnen, so both sides depend on the culture settings.
            xnVerb.Attributes.Append(xmlizer.CreateAttribute("GeändertAm")).Value = Verben(i).GeändertAm.ToString
            xnInfinitive = xmlizer.CreateElement("Infinitive")
            For ii As Integer = 0 To SprachArt.Infinitive.Count - 1
                xnInfinitive.Attributes.Append(xmlizer.CreateAttribute("Infinitiv" & ii)).Value = Verben(i).Infinitive(ii)
            Next
            xnVerb.AppendChild(xnInfinitive)


            xnZeiten = xmlizer.CreateElement("Zeiten")
            'Zeit
            For ii As Integer = 0 To SprachArt.Zeiten.Count - 1
                xnCurrentElement = xmlizer.CreateElement("Zeit")
                xnCurrentElement.Attributes.Append(xmlizer.CreateAttribute("Index")).Value = ii.ToString
                'Person
                For iii As Integer = 0 To SprachArt.Zeiten(ii).AnzahlPersonen - 1
                    ' For Spanish verbs with a participle, a person equal to its generated
                    ' compound form is stored empty so that Öffnen regenerates it, while a form
                    ' that differs is kept as entered. E.g. participle "hablado" with tense 5,
                    ' person 2: "ha hablado" is saved as an empty attribute.
                    If SprachArt.SprachName.ToLower = "spanish" AndAlso _
                       Verben(i).Zeiten(9) IsNot Nothing AndAlso _
                       Verben(i).Zeiten(9).Personen(0) IsNot Nothing AndAlso _
                       Verben(i).Zeiten(9).Personen(0).Trim.Length > 0 Then
                        If Verben(i).Zeiten(ii).Personen(iii) = GetZusammengesetzteZeit(ii, iii, Verben(i).Zeiten(9).Personen(0)) Then
                            xnCurrentElement.Attributes.Append(xmlizer.CreateAttribute("Person" & iii)).Value = String.Empty
                        Else
                            xnCurrentElement.Attributes.Append(xmlizer.CreateAttribute("Person" & iii)).Value = Verben(i).Zeiten(ii).Personen(iii)
                        End If
                    Else
                        xnCurrentElement.Attributes.Append(xmlizer.CreateAttribute("Person" & iii)).Value = Verben(i).Zeiten(ii).Personen(iii)
                    End If
                Next
                xnCurrentElement.Attributes.Append(xmlizer.CreateAttribute("Unregelmäßig")).Value = Verben(i).Zeiten(ii).Unregelmäßig.ToString
                xnZeiten.AppendChild(xnCurrentElement)
            Next
            xnVerb.AppendChild(xnZeiten)

            xnVerben.AppendChild(xnVerb)
        Next
        xnRoot.AppendChild(xnVerben)

        xmlizer.AppendChild(xnRoot)

        ' FileMode.Create truncates any existing file, so the old content is gone once saving
        ' starts.
        fs = New IO.FileStream(Dateiname, IO.FileMode.Create, IO.FileAccess.Write)
        gzs = New GZipStream(fs, CompressionMode.Compress)
        ' The XmlTextWriter owns the GZipStream, which owns the file. Closing the writer flushes
        ' the GZip trailer and closes all three, even when writing fails.
        xtw = New XmlTextWriter(gzs, System.Text.Encoding.UTF8)
        xtw.Formatting = Formatting.None
        Try
            xmlizer.Save(xtw)
        Finally
            xtw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Appends a language only if absent; every verb's Infinitive grows by one so the indices stay
    ''' aligned, with the new slot left Nothing.
    ''' </summary>
    Sub InfinitivHinzufügen(ByVal Sprache As String)
        If SprachArt.Infinitive.IndexOf(Sprache) = -1 Then
            ReDim Preserve SprachArt.Infinitive.iInfinitiv(SprachArt.Infinitive.Count)
            SprachArt.Infinitive(SprachArt.Infinitive.Count - 1) = Sprache
            For i As Integer = 0 To Verben.Count - 1
                ReDim Preserve Verben(i).Infinitive(SprachArt.Infinitive.Count - 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Inserts a language at PositionsIndex or, if it is present, moves it there, and applies the
    ''' same change to every verb's Infinitive. Insert example: [A,B,C] with X at 1 gives [A,X,B,C],
    ''' and each verb gets an empty string at 1. PositionsIndex must lie between 0 and the old
    ''' Count.
    ''' </summary>
    Sub InfinitivHinzufügen(ByVal Sprache As String, ByVal PositionsIndex As Integer)
        Dim altePos As Integer = SprachArt.Infinitive.IndexOf(Sprache)
        If altePos = -1 Then
            ReDim Preserve SprachArt.Infinitive.iInfinitiv(SprachArt.Infinitive.Count)
            For i As Integer = SprachArt.Infinitive.Count - 1 To PositionsIndex + 1 Step -1
                SprachArt.Infinitive(i) = SprachArt.Infinitive(i - 1)
            Next
            SprachArt.Infinitive(PositionsIndex) = Sprache

            For i As Integer = 0 To Verben.Count - 1
                With Verben(i)
                    ReDim Preserve .Infinitive(SprachArt.Infinitive.Count - 1)
                    For ii As Integer = .Infinitive.Length - 1 To PositionsIndex + 1 Step -1
                        .Infinitive(ii) = .Infinitive(ii - 1)
                    Next
                    .Infinitive(PositionsIndex) = String.Empty
                End With
            Next
        ElseIf altePos <> PositionsIndex Then
            Dim ausgeschnitten As String
            ' Schritt is +1 when moving right and -1 when moving left. Example: in [A,B,C,D],
            ' moving D from 3 to 1 copies 2→3 and 1→2, giving [A,B,B,C], then writes D at 1:
            ' [A,D,B,C].
            Dim Schritt As Integer = Math.Sign(PositionsIndex - altePos)
            For i As Integer = altePos To PositionsIndex - Schritt Step Schritt
                SprachArt.Infinitive(i) = SprachArt.Infinitive(i + Schritt)
            Next
            SprachArt.Infinitive(PositionsIndex) = Sprache

            For i As Integer = 0 To Verben.Count - 1
                With Verben(i)
                    ' Each verb's string is saved before the shift overwrites it, then placed at
                    ' the target index.
                    ausgeschnitten = .Infinitive(altePos)
                    For ii As Integer = altePos To PositionsIndex - Schritt Step Schritt
                        .Infinitive(ii) = .Infinitive(ii + Schritt)
                    Next
                    .Infinitive(PositionsIndex) = ausgeschnitten
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' A tense is added only if its name is new; each verb gets an empty clsVerbZeit with that
    ''' person count in the new last slot.
    ''' </summary>
    Sub ZeitHinzufügen(ByVal ZeitName As String, ByVal PersonenAnzahl As Integer, ByVal PersonenArt As String)
        If SprachArt.Zeiten.IndexOf(ZeitName) = -1 Then
            SprachArt.Zeiten.Add(ZeitName, PersonenAnzahl, PersonenArt)
            For i As Integer = 0 To Verben.Count - 1
                ReDim Preserve Verben(i).Zeiten(SprachArt.Zeiten.Count - 1)
                Verben(i).Zeiten(SprachArt.Zeiten.Count - 1) = New clsVerbZeit(PersonenAnzahl)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reopens Datei as &lt;directory&gt;\&lt;name&gt;.uvd through Öffnen and compares each old
    ''' verb with the in-memory verb of the same key; old verbs with no match are skipped. With
    ''' ÄndereGeändertAm False it returns True at the first difference, or when an in-memory key is
    ''' missing from the old file, else False. With True it sets GeändertAm to Now on each differing
    ''' verb and ends with the default False. Any exception returns False.
    ''' </summary>
    Function CompareToOld(ByVal Datei As String, ByVal ÄndereGeändertAm As Boolean) As Boolean
        Dim AlteDatei As New clsVerbenDatei(IO.Path.GetDirectoryName(Datei))
        Dim Index As Integer
        Dim AnzahlVerbenGeändert As Integer
        Try
            AlteDatei.Öffnen(IO.Path.GetFileNameWithoutExtension(Datei))
            For i As Integer = 0 To AlteDatei.Verben.Count - 1
                Index = Verben.IndexOfKey(AlteDatei.Verben(i).Key)
                If Index > -1 Then
                    ' Languages and tenses are compared by index over the old file's counts, so
                    ' both files must share the same order for those indices.
                    For x As Integer = 0 To AlteDatei.SprachArt.Infinitive.Count - 1
                        ' VB string comparison treats Nothing and an empty string as equal, so
                        ' that difference alone is no change.
                        If AlteDatei.Verben(i).Infinitive(x) <> Verben(Index).Infinitive(x) Then
                            If ÄndereGeändertAm Then
                                AnzahlVerbenGeändert += 1
                                Verben(Index).GeändertAm = Now
                                ' Jumps to the label at the loop end, so a verb is stamped once
                                ' however many of its fields differ.
                                GoTo WeiterMitNaechstemVerb
                            Else
                                Return True
                            End If
                        End If
                    Next
                    ' Languages the old file lacks count as a change only where this verb has
                    ' text.
                    If AlteDatei.SprachArt.Infinitive.Count < SprachArt.Infinitive.Count Then
                        For x As Integer = AlteDatei.SprachArt.Infinitive.Count To SprachArt.Infinitive.Count - 1
                            If Not String.IsNullOrEmpty(Verben(Index).Infinitive(x)) Then
                                If ÄndereGeändertAm Then
                                    AnzahlVerbenGeändert += 1
                                    Verben(Index).GeändertAm = Now
                                    GoTo WeiterMitNaechstemVerb
                                Else
                                    Return True
                                End If
                            End If
                        Next
                    End If
                    For x As Integer = 0 To AlteDatei.SprachArt.Zeiten.Count - 1
                        If AlteDatei.Verben(i).Zeiten(x).Unregelmäßig <> Verben(Index).Zeiten(x).Unregelmäßig Then
                            If ÄndereGeändertAm Then
                                AnzahlVerbenGeändert += 1
                                Verben(Index).GeändertAm = Now
                                GoTo WeiterMitNaechstemVerb
                            Else
                                Return True
                            End If
                        End If
                        For ii As Integer = 0 To AlteDatei.SprachArt.Zeiten(x).AnzahlPersonen - 1
                            If AlteDatei.Verben(i).Zeiten(x).Personen(ii) <> Verben(Index).Zeiten(x).Personen(ii) Then
                                If ÄndereGeändertAm Then
                                    AnzahlVerbenGeändert += 1
                                    Verben(Index).GeändertAm = Now
                                    GoTo WeiterMitNaechstemVerb
                                Else
                                    Return True
                                End If
                            End If
                        Next
                    Next
                    ' In the same way, tenses added since the old file count only where this verb
                    ' has a person form.
                    If AlteDatei.SprachArt.Zeiten.Count < SprachArt.Zeiten.Count Then
                        For x As Integer = AlteDatei.SprachArt.Zeiten.Count To SprachArt.Zeiten.Count - 1
                            For ii As Integer = 0 To SprachArt.Zeiten(x).AnzahlPersonen - 1
                                If Not String.IsNullOrEmpty(Verben(Index).Zeiten(x).Personen(ii)) Then
                                    If ÄndereGeändertAm Then
                                        AnzahlVerbenGeändert += 1
                                        Verben(Index).GeändertAm = Now
                                        GoTo WeiterMitNaechstemVerb
                                    Else
                                        Return True
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
WeiterMitNaechstemVerb:
            Next
            ' Verbs new since the old file matter only in checking mode; in stamping mode
            ' execution falls through to the function's default False.
            If Not ÄndereGeändertAm Then
                For i As Integer = 0 To Verben.Count - 1
                    If AlteDatei.Verben.IndexOfKey(Verben(i).Key) = -1 Then
                        Return True
                    End If
                Next
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Merges Datei into this file only when it exists and was written after
    ''' Einstellungen.LetztesVerbendateiUpdate. The tense layout is adjusted, languages and tenses
    ''' are aligned, verbs are added or replaced by key, and the result is saved. Returns True after
    ''' saving, and False when skipped or on any exception.
    ''' </summary>
    Function NeueDateiHinzufügen(ByVal Datei As String) As Boolean
        Try
            If IO.File.Exists(Datei) AndAlso IO.File.GetLastWriteTime(Datei) > Einstellungen.LetztesVerbendateiUpdate Then
                Dim NeueDatei As New clsVerbenDatei(IO.Path.GetDirectoryName(Datei))
                NeueDatei.Öffnen(IO.Path.GetFileNameWithoutExtension(Datei))
                ' Italian case: when this file has three tenses starting with a six-person one and
                ' the new file starts with a one-person tense, two one-person tenses go in front
                ' so tense indices match the new file.
                If IO.Path.GetFileNameWithoutExtension(Datei).ToLower = "italian" _
                    AndAlso SprachArt.Zeiten(0).AnzahlPersonen = 6 _
                    AndAlso NeueDatei.SprachArt.Zeiten(0).AnzahlPersonen = 1 _
                    AndAlso SprachArt.Zeiten.Count = 3 Then
                    ' Upper bound Count+1 gives length 5; the loop then runs x = 2, 1, 0 and
                    ' copies each tense two slots up (2→4, 1→3, 0→2) before slots 0 and 1 are
                    ' replaced.
                    ReDim Preserve SprachArt.Zeiten.zZeit(SprachArt.Zeiten.Count + 1)
                    For x As Integer = SprachArt.Zeiten.Count - 3 To 0 Step -1
                        SprachArt.Zeiten(x + 2) = SprachArt.Zeiten(x)
                    Next
                    SprachArt.Zeiten.zZeit(0) = New clsZeit("gerundio", 1, "leer")
                    SprachArt.Zeiten.zZeit(1) = New clsZeit("participo", 1, "leer")
                    For i As Integer = 0 To Verben.Count - 1
                        ReDim Preserve Verben(i).Zeiten(SprachArt.Zeiten.Count - 1)
                        ' The same two-slot shift for each verb, written out for the three old
                        ' tenses, with fresh one-person tenses at 0 and 1.
                        Verben(i).Zeiten(4) = Verben(i).Zeiten(2)
                        Verben(i).Zeiten(3) = Verben(i).Zeiten(1)
                        Verben(i).Zeiten(2) = Verben(i).Zeiten(0)
                        Verben(i).Zeiten(0) = New clsVerbZeit(1)
                        Verben(i).Zeiten(1) = New clsVerbZeit(1)
                    Next
                End If
                ' Placing each of the new file's languages at its own index makes indices 0 to n-1
                ' follow the new file's order, given distinct names, and pushes languages only
                ' this file has behind them.
                For i As Integer = 0 To NeueDatei.SprachArt.Infinitive.Count - 1
                    InfinitivHinzufügen(NeueDatei.SprachArt.Infinitive(i), i)
                Next


                ' Tenses are matched by index: existing ones take the new file's name but keep
                ' their person count, and extra ones are appended.
                For i As Integer = 0 To NeueDatei.SprachArt.Zeiten.Count - 1
                    If Not SprachArt.Zeiten.Count - 1 < i Then
                        SprachArt.Zeiten(i).Name = NeueDatei.SprachArt.Zeiten(i).Name
                    Else
                        ZeitHinzufügen(NeueDatei.SprachArt.Zeiten(i).Name, NeueDatei.SprachArt.Zeiten(i).AnzahlPersonen, NeueDatei.SprachArt.Zeiten(i).PersonenNamen)
                    End If
                Next

                Dim Index As Integer
                For i As Integer = 0 To NeueDatei.Verben.Count - 1
                    ' The new file's verb gets empty slots for this file's own languages and tenses.
                    With NeueDatei.Verben(i)
                        ReDim Preserve .Infinitive(SprachArt.Infinitive.Count - 1)
                        ' Starts at the verb's current length so only missing tense slots are
                        ' made, e.g. length 5 with 7 tenses creates slots 5 and 6.
                        For x As Integer = .Zeiten.Length To SprachArt.Zeiten.Count - 1
                            ReDim Preserve .Zeiten(x)
                            .Zeiten(x) = New clsVerbZeit(SprachArt.Zeiten(x).AnzahlPersonen)
                        Next
                    End With
                    ' A new key appends the verb; a known key is replaced only when the incoming
                    ' GeändertAm is later, so ties keep the existing verb.
                    Index = Verben.IndexOfKey(NeueDatei.Verben(i).Key)
                    If Index = -1 Then
                        Verben.Add(NeueDatei.Verben(i))
                    Else
                        If Verben(Index).GeändertAm < NeueDatei.Verben(i).GeändertAm Then
                            Verben(Index) = NeueDatei.Verben(i)
                        End If
                    End If
                Next

                NeueDatei = Nothing

                ' Writes the merged result to this instance's Dateiname.
                Speichern()

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
End Namespace
