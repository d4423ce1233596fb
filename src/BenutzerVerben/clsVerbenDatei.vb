' Loads and saves one user's verb statistics and practice settings for one language as
' gzip-compressed XML. The constructor opens the main verb list through
' Hauptverben.clsVerbenDatei, builds an empty clsVerben sized to that language's tenses, reads the
' user file if it exists, and finally fills a default tense list when none was loaded. Öffnen
' keeps only Verb elements whose Key exists in the main list, and Speichern rewrites the whole
' file from memory. The file name joins the path, the user, a hyphen, a language name and the
' extension .uvb.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports System.Text

Namespace BenutzerVerben
Public Class clsVerbenDatei
    Private Sprache As String
    Private Benutzer As String
    Private SpeicherungsPfad As String
    Private HauptVerben As Hauptverben.clsVerbenDatei
    Public SprachArt As Hauptverben.clsSprachArt
    Public Verben As clsVerben
    ''' <summary>
    ''' Starts with the defaults from clsEinstellungen; Öffnen overwrites them from the file.
    ''' </summary>
    Public Einstellungen As New clsEinstellungen

    Public Sub New(ByVal Sprache As String, ByVal Benutzer As String, ByVal Speicherungspfad As String)
        Me.Sprache = Sprache
        Me.Benutzer = Benutzer
        Me.SpeicherungsPfad = Speicherungspfad
        HauptVerben = New Hauptverben.clsVerbenDatei(Speicherungspfad)
        HauptVerben.Öffnen(Sprache)
        SprachArt = HauptVerben.SprachArt
        ' Statistic arrays are sized from the tense count here, which limits which IDs Öffnen can
        ' store.
        Verben = New clsVerben(HauptVerben.Verben, SprachArt.Zeiten.Count)
        If IO.File.Exists(Speicherungspfad & Benutzer & "-" & Sprache & ".uvb") Then
            Öffnen()
        End If
        ' Runs without a file or with an empty Zeiten attribute: -1 for the infinitive, then each
        ' tense in order, so 3 tenses give {-1, 0, 1, 2}.
        If Einstellungen.Zeiten Is Nothing Then
            ReDim Einstellungen.Zeiten(SprachArt.Zeiten.Count)
            Einstellungen.Zeiten(0) = -1
            For i As Integer = 1 To Einstellungen.Zeiten.GetUpperBound(0)
                Einstellungen.Zeiten(i) = i - 1
            Next
        End If
    End Sub

    Private Sub Öffnen()
        Dim ZeitOrdnung() As String
        ' FileShare.ReadWrite lets other handles keep the file open for writing while it is read.
        Dim Datei As New FileStream(SpeicherungsPfad & Benutzer & "-" & SprachArt.SprachName & ".uvb", FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Dim Zip As New GZipStream(Datei, CompressionMode.Decompress)

        Dim Document As New XmlDocument
        ' With no resolver, no external resources such as DTDs or entities are fetched while
        ' loading.
        Document.XmlResolver = Nothing
        Try
            Document.Load(Zip)
        Finally
            ' Closing the GZipStream also closes the file stream beneath it, even when loading
            ' fails.
            Zip.Close()
        End Try

        Dim Verben As XmlElement = Document.SelectSingleNode("Verbentrainer/Verben")
        ' A file stored for another language is rejected; the message is "FSE" followed by the
        ' stored name.
        If Not SprachArt.SprachName = Verben.GetAttribute("SprachName") Then
            Throw New System.Exception("FSE" & Verben.GetAttribute("SprachName"))
        End If
        Dim VerbNode As XmlElement
        Dim Verb As clsVerb
        Dim Statistik As XmlElement
        Dim Nodes As XmlNodeList
        Dim i As Integer
        Dim Zeit As Integer

        VerbNode = Verben.FirstChild
        Do While VerbNode IsNot Nothing
            ' Keys missing from the main list are skipped, so their statistics drop out at the
            ' next Speichern.
            If VerbNode.Name = "Verb" AndAlso Me.Verben.hVerben.IndexOfKey(VerbNode.GetAttribute("Key")) > -1 Then
                Verb = Me.Verben.Add(VerbNode.GetAttribute("Key"))
                Statistik = VerbNode.SelectSingleNode("Statistik")
                ' Converted implicitly from the attribute text; Speichern writes these dates with
                ' Date.ToString, so both sides rely on the current culture's format.
                Verb.ZuletztGelernt = Statistik.GetAttribute("ZuletztGelernt")
                Nodes = Statistik.SelectNodes("Zeit")
                For i = 0 To Nodes.Count - 1
                    Zeit = Nodes(i).Attributes("ID").InnerText
                    ' IDs beyond the slot count set in the constructor are ignored rather than
                    ' stored.
                    If Zeit <= Verb.ZeitenStatistik.GetUpperBound(0) Then
                        Verb.ZeitenStatistik(Zeit).Richtig = Nodes(i).Attributes("Richtig").InnerText
                        Verb.ZeitenStatistik(Zeit).Falsch = Nodes(i).Attributes("Falsch").InnerText
                        Verb.ZeitenStatistik(Zeit).TippFehler = Nodes(i).Attributes("TippFehler").InnerText
                        Verb.ZeitenStatistik(Zeit).ZuletztGelernt = Nodes(i).Attributes("ZuletztGelernt").InnerText
                    End If
                Next
            End If
            VerbNode = VerbNode.NextSibling
        Loop

        Dim Einstellungen As XmlElement = Document.SelectSingleNode("Verbentrainer/Einstellungen")
        ' Speichern writes these as "True" or "False" via Boolean.ToString, converted back
        ' implicitly here.
        Me.Einstellungen.InfinitivImmer = Einstellungen.GetAttribute("InfinitivImmer")
        Me.Einstellungen.NurEineZeitProVerb = Einstellungen.GetAttribute("NurEineZeitProVerb")
        Me.Einstellungen.NurUnregelmäßige = Einstellungen.GetAttribute("NurUnregelmäßige")

        ' "-1|0|2" splits into three entries; an empty attribute yields none, so Zeiten becomes
        ' Nothing and the constructor fills the defaults.
        ZeitOrdnung = Einstellungen.GetAttribute("Zeiten").Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
        If ZeitOrdnung Is Nothing OrElse ZeitOrdnung.Length = 0 Then
            Me.Einstellungen.Zeiten = Nothing
        Else
            ReDim Me.Einstellungen.Zeiten(ZeitOrdnung.GetUpperBound(0))
            For i = 0 To ZeitOrdnung.GetUpperBound(0)
                Me.Einstellungen.Zeiten(i) = CShort(ZeitOrdnung(i))
            Next
        End If

        Document = Nothing
    End Sub

    ''' <summary>
    ''' Builds Verbentrainer with Verben, Verb, Statistik and Zeit elements plus Einstellungen,
    ''' mirroring what Öffnen reads, and replaces any existing file through FileMode.Create.
    ''' </summary>
    Public Sub Speichern()
        Dim Document As New XmlDocument
        Dim Verbentrainer As XmlNode = Document.CreateElement("Verbentrainer")
        Dim Verben As XmlNode = Document.CreateElement("Verben")
            Verben.Attributes.Append(Document.CreateAttribute("SprachName")).Value = SprachArt.SprachName
            Dim VerbNode As XmlNode
            Dim StatistikNode As XmlNode
            Dim ZeitNode As XmlNode
            Dim i As Integer
            Dim ii As Integer
            For i = 0 To Me.Verben.Count - 1
                VerbNode = Document.CreateElement("Verb")
                VerbNode.Attributes.Append(Document.CreateAttribute("Key")).Value = Me.Verben(i).Key.ToString
                StatistikNode = Document.CreateElement("Statistik")
                StatistikNode.Attributes.Append(Document.CreateAttribute("ZuletztGelernt")).Value = Me.Verben(i).ZuletztGelernt.ToString
                ' Writes tense count + 1 Zeit elements per verb, ID 0 for the infinitives and ID k
                ' + 1 for tense k, matching ZeitenStatistik.
                For ii = 0 To SprachArt.Zeiten.Count
                    ZeitNode = Document.CreateElement("Zeit")
                    ZeitNode.Attributes.Append(Document.CreateAttribute("ID")).Value = ii.ToString
                    ZeitNode.Attributes.Append(Document.CreateAttribute("Richtig")).Value = Me.Verben(i).ZeitenStatistik(ii).Richtig.ToString
                    ZeitNode.Attributes.Append(Document.CreateAttribute("Falsch")).Value = Me.Verben(i).ZeitenStatistik(ii).Falsch.ToString
                    ZeitNode.Attributes.Append(Document.CreateAttribute("TippFehler")).Value = Me.Verben(i).ZeitenStatistik(ii).TippFehler.ToString
                    ZeitNode.Attributes.Append(Document.CreateAttribute("ZuletztGelernt")).Value = Me.Verben(i).ZeitenStatistik(ii).ZuletztGelernt.ToString
                    StatistikNode.AppendChild(ZeitNode)
                Next
                VerbNode.AppendChild(StatistikNode)
                Verben.AppendChild(VerbNode)
            Next
        Verbentrainer.AppendChild(Verben)
        Dim Einstellungen As XmlNode = Document.CreateElement("Einstellungen")
            Dim Zeiten As New StringBuilder
            If Not Me.Einstellungen.Zeiten Is Nothing Then
                For i = 0 To Me.Einstellungen.Zeiten.GetUpperBound(0)
                    Zeiten.Append(Me.Einstellungen.Zeiten(i)).Append("|")
                Next
                ' Drops the trailing separator, so {-1, 0, 2} is written as "-1|0|2".
                Zeiten.Length -= 1
            End If
            Einstellungen.Attributes.Append(Document.CreateAttribute("Zeiten")).Value = Zeiten.ToString
            Einstellungen.Attributes.Append(Document.CreateAttribute("InfinitivImmer")).Value = Me.Einstellungen.InfinitivImmer.ToString
            Einstellungen.Attributes.Append(Document.CreateAttribute("NurUnregelmäßige")).Value = Me.Einstellungen.NurUnregelmäßige.ToString
            Einstellungen.Attributes.Append(Document.CreateAttribute("NurEineZeitProVerb")).Value = Me.Einstellungen.NurEineZeitProVerb.ToString
        Verbentrainer.AppendChild(Einstellungen)

        Document.AppendChild(Verbentrainer)
        Dim Datei As New FileStream(SpeicherungsPfad & Benutzer & "-" & SprachArt.SprachName & ".uvb", FileMode.Create, FileAccess.Write)
        Dim Zip As New GZipStream(Datei, CompressionMode.Compress)
        Dim XmlWriter As New XmlTextWriter(Zip, Encoding.UTF8)
        XmlWriter.Formatting = Formatting.None
        Try
            Document.Save(XmlWriter)
        Finally
            ' Closing the writer closes the gzip and file streams, even when writing fails; the
            ' compressed data is complete only after this.
            XmlWriter.Close()
        End Try
    End Sub
End Class
End Namespace
