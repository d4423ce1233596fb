Imports System.IO.Compression
Imports System.Xml

' Mono's WinForms and its drawing library crash when tests build controls on several threads.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Hilfen
    ''' <summary>
    ''' A new empty folder, with the trailing separator that the library's paths expect.
    ''' </summary>
    Function NeuerOrdner() As String
        Dim Ordner As String = IO.Path.Combine(IO.Path.GetTempPath(), "vt-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Ordner)
        Return Ordner & IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Saves Ordner/French.uvd: the languages German, French and English, a present tense of six
    ''' persons and a one-person participle, and two verbs, "aller" irregular and "parler" with
    ''' only its infinitives.
    ''' </summary>
    Function NeueFranzösischeDatei(ByVal Ordner As String) As Hauptverben.clsVerbenDatei
        Dim Datei As Hauptverben.clsVerbenDatei = NeueDatei(Ordner, "French")
        Datei.InfinitivHinzufügen("German", 0)
        Datei.InfinitivHinzufügen("English")
        Datei.ZeitHinzufügen("présent", 6, "je|tu|il|nous|vous|ils")
        Datei.ZeitHinzufügen("participe passé", 1, "leer")
        Dim Aller As Hauptverben.clsVerb = Datei.Verben.Add()
        Aller.Infinitive = {"gehen", "aller", "to go"}
        Aller.Zeiten(0).Personen = {"vais", "vas", "va", "allons", "allez", "vont"}
        Aller.Zeiten(1).Personen(0) = "allé"
        Aller.Unregelmäßig = True
        Datei.Verben.Add().Infinitive = {"sprechen", "parler", "to speak"}
        Datei.Speichern()
        Return Datei
    End Function

    ''' <summary>
    ''' A new, unsaved verb file Ordner/Sprache.uvd whose one language is its own.
    ''' </summary>
    Function NeueDatei(ByVal Ordner As String, ByVal Sprache As String) As Hauptverben.clsVerbenDatei
        Dim Datei As New Hauptverben.clsVerbenDatei(Ordner)
        Datei.Dateiname = Ordner & Sprache & ".uvd"
        Datei.SprachArt.SprachName = Sprache
        Datei.InfinitivHinzufügen(Sprache)
        Return Datei
    End Function

    Function Öffne(ByVal Ordner As String, ByVal Sprache As String) As Hauptverben.clsVerbenDatei
        Dim Datei As New Hauptverben.clsVerbenDatei(Ordner)
        Datei.Öffnen(Sprache)
        Return Datei
    End Function

    ''' <summary>
    ''' The XML inside a gzip-compressed verb or statistics file, as it lies on disk.
    ''' </summary>
    Function LeseXml(ByVal Datei As String) As XmlDocument
        Dim Xml As New XmlDocument
        Using Zip As New GZipStream(IO.File.OpenRead(Datei), CompressionMode.Decompress)
            Xml.Load(Zip)
        End Using
        Return Xml
    End Function

    Function FindeControl(ByVal Wurzel As Control, ByVal Schlüssel As String) As Control
        For Each Kind As Control In Wurzel.Controls
            If Kind.Name = Schlüssel OrElse Kind.Text = Schlüssel OrElse Schlüssel.Equals(Kind.Tag) Then Return Kind
            Dim Gefunden As Control = FindeControl(Kind, Schlüssel)
            If Gefunden IsNot Nothing Then Return Gefunden
        Next
        Return Nothing
    End Function
End Module
