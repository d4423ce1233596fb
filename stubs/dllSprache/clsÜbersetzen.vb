''' <summary>
''' Stand-in for the translation library dllSprache, which is not to be had. It reads a table of
''' "Schlüssel=Text" lines and translates keys and controls with it.
''' </summary>
Public Class clsÜbersetzen
    Private ReadOnly Tabelle As New Dictionary(Of String, String)

    Public Sub New(ByVal Übersetzung As String)
        For Each Zeile As String In Übersetzung.Split(New Char() {ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
            Dim Gleich As Integer = Zeile.IndexOf("="c)
            If Gleich > 0 Then Tabelle(Zeile.Substring(0, Gleich)) = Zeile.Substring(Gleich + 1)
        Next
    End Sub

    ''' <summary>
    ''' The table's text for the key; else the key with each "+"-separated part that the table
    ''' holds replaced, so "Key1+e" reads "Strg+e"; else the key itself.
    ''' </summary>
    Public Function Übersetze(ByVal Schlüssel As String) As String
        Dim Text As String = Nothing
        If Tabelle.TryGetValue(Schlüssel, Text) Then Return Text
        Dim Teile() As String = Schlüssel.Split("+"c)
        For i As Integer = 0 To Teile.Length - 1
            If Tabelle.TryGetValue(Teile(i), Text) Then Teile(i) = Text
        Next
        Return String.Join("+", Teile)
    End Function

    ''' <summary>
    ''' Sets Text on the control and every child whose key is in the table. The key is the Tag
    ''' where that is a non-empty String, else the Name.
    ''' </summary>
    Public Sub ÜbersetzeControl(ByVal Control As Control)
        Dim Schlüssel As String = TryCast(Control.Tag, String)
        If String.IsNullOrEmpty(Schlüssel) Then Schlüssel = Control.Name
        Dim Text As String = Nothing
        If Tabelle.TryGetValue(Schlüssel, Text) Then Control.Text = Text
        For Each Kind As Control In Control.Controls
            ÜbersetzeControl(Kind)
        Next
    End Sub
End Class
