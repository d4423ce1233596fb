' A user control for editing one verb. ZeigeTextFelder must run first: it builds a text box for
' each infinitive and for each person of each tense of the language, plus an irregular check box
' per tense. The Verb setter then fills those boxes. Edits go back into the verb through the
' Validating and check box handlers, and each handler raises an event for the host. The ZeigeVerb
' flag is set while the control writes to its own boxes, so the handlers skip those writes rather
' than treat them as user edits.
Imports System.ComponentModel
Imports VerbentrainerDLL.Hauptverben

''' <summary>
''' Holds the controls of one tense: a box per person, the tense's irregular check box, and the
''' width of its widest person label.
''' </summary>
Friend Class clstxtZeiten
    Friend txtPersonen() As TextBox
    Friend chkUnregelmäßig As CheckBox

    ''' <summary>
    ''' Accumulates the widest label width while one tense page is built. Boxes and the check box
    ''' are placed at this value plus 6. With no labels it stays 0, so the boxes sit at x = 6.
    ''' </summary>
    Friend LängsterLabel As Integer
End Class

Friend Enum eTasten
    Keine
    Strg
    Alt
    StrgAlt
End Enum

Partial Public Class uscVerbKonjugation
    Private txtInfinitive() As TextBox
    Private txtZeiten() As clstxtZeiten

    Private ZeigeVerb As Boolean
    Private vVerb As clsVerb

    Public Event UnregelmäßigGeändert()
    Public Event InfinitivGeändert()
    Public Event ZeitGeändert()

    Public Sonderzeichen As clsSonderzeichenAnzeigen
    Private Übersetzen As dllSprache.clsÜbersetzen
    Private Sprachart As clsSprachArt
    Public NichtAusmachen As Boolean = False

    ''' <summary>
    ''' Setting a verb copies its infinitives, persons and per-tense irregular flags into the boxes.
    ''' The loops index the arrays built by ZeigeTextFelder, so the verb must not have more entries
    ''' than the current language layout. Nothing disables the boxes from being filled beyond that
    ''' check.
    ''' </summary>
    Public Property Verb() As clsVerb
        Get
            Return vVerb
        End Get
        Set(ByVal value As clsVerb)
            vVerb = value
            If vVerb IsNot Nothing Then
                ' Raised while filling so that the CheckedChanged handlers ignore the programmatic
                ' changes below.
                ZeigeVerb = True
                tlpVerb.Enabled = True
                For i As Integer = 0 To vVerb.Infinitive.GetUpperBound(0)
                    txtInfinitive(i).Text = vVerb.Infinitive(i)
                Next
                ' The overall check box is ticked only when every tense is ticked. With no tenses
                ' at all it stays True.
                Dim IstVerbUnregelmäßig As Boolean = True
                For t As Integer = 0 To vVerb.Zeiten.GetUpperBound(0)
                    For p As Integer = 0 To vVerb.Zeiten(t).Personen.GetUpperBound(0)
                        txtZeiten(t).txtPersonen(p).Text = _
                          vVerb.Zeiten(t).Personen(p)
                    Next
                    txtZeiten(t).chkUnregelmäßig.Checked = vVerb.Zeiten(t).Unregelmäßig
                    If txtZeiten(t).chkUnregelmäßig.Checked = False Then
                        IstVerbUnregelmäßig = False
                    End If
                Next
                chkVerbUnregelmäßig.Checked = IstVerbUnregelmäßig
                ZeigeVerb = False
            Else
                tlpVerb.Enabled = False
            End If
        End Set
    End Property

    Public Sub FocusFirstText()
        If txtInfinitive IsNot Nothing AndAlso txtInfinitive.Length > 0 Then
            txtInfinitive(0).Focus()
        End If
    End Sub

    ''' <summary>
    ''' Validating handler shared by all boxes. The Tag says which verb slot the box edits. The box
    ''' text is first replaced by NurEinLeer's result, so the comparison and the stored value use
    ''' the same text.
    ''' </summary>
    Public Sub TextBoxValidate(ByVal sender As Object, ByVal e As CancelEventArgs)
        If Me.ZeigeVerb = False AndAlso Me.Verb IsNot Nothing Then
            Dim txtBox As TextBox = CType(sender, TextBox)
            Dim TextBoxTag As String = CType(txtBox.Tag, String)
            Dim tagT() As String = TextBoxTag.Split(New Char() {"|"c})
            txtBox.Text = NurEinLeer(txtBox.Text)
            'sehen, welches Textbox sich geändert hat
            Select Case tagT(0)
                Case "Z"
                    If vVerb.Zeiten(CInt(tagT(1))).Personen(CInt(tagT(2))) <> txtBox.Text Then
                        ' For tense index 9 of the language named "spanish", a change also
                        ' regenerates other persons. Every person, in every tense, that is empty
                        ' or still equals the form GetZusammengesetzteZeit builds from the old
                        ' value of tense 9 person 0 is rebuilt from the new text. An empty text
                        ' clears those persons instead. Hand-edited forms that differ are kept.
                        If CInt(tagT(1)) = 9 AndAlso Sprachart.SprachName.ToLower = "spanish" Then

                            For t As Integer = 0 To Sprachart.Zeiten.Count - 1
                                For p As Integer = 0 To Sprachart.Zeiten(t).AnzahlPersonen - 1
                                    If String.IsNullOrEmpty(vVerb.Zeiten(t).Personen(p)) OrElse _
                                            vVerb.Zeiten(t).Personen(p) = clsVerbenDatei.GetZusammengesetzteZeit(t, p, vVerb.Zeiten(9).Personen(0)) Then
                                        If txtBox.Text.Length > 0 Then
                                            vVerb.Zeiten(t).Personen(p) = _
                                                clsVerbenDatei.GetZusammengesetzteZeit(t, p, txtBox.Text)
                                        Else
                                            vVerb.Zeiten(t).Personen(p) = String.Empty
                                        End If
                                    End If
                                Next
                            Next
                            ' The edited cell is set explicitly after the loop, and Verb = vVerb
                            ' redisplays every box, because the loop may have changed persons in
                            ' other tenses.
                            vVerb.Zeiten(CInt(tagT(1))).Personen(CInt(tagT(2))) = txtBox.Text
                            Verb = vVerb
                        Else

                            vVerb.Zeiten(CInt(tagT(1))).Personen(CInt(tagT(2))) = txtBox.Text
                        End If
                        RaiseEvent ZeitGeändert()
                    End If
                Case "I"
                    ' The infinitive at the position of the language's own name must not be empty.
                    ' Cancelling the event keeps focus in the box, and NichtAusmachen signals the
                    ' blocked state to the host.
                    Dim SpracheIndex As Integer = Sprachart.Infinitive.IndexOf(Sprachart.SprachName)
                    If CInt(tagT(1)) = SpracheIndex AndAlso txtBox.Text.Length = 0 Then
                        erpInfinitv.SetError(txtBox, Übersetzen.Übersetze("LeererInfinitiv"))
                        Me.NichtAusmachen = True
                        e.Cancel = True
                    Else
                        erpInfinitv.SetError(txtBox, String.Empty)
                        Me.NichtAusmachen = False
                    End If
                    ' The event is raised only on a real change. Revalidating an unchanged box
                    ' stays silent.
                    If vVerb.Infinitive(CInt(tagT(1))) <> txtBox.Text Then
                        vVerb.Infinitive(CInt(tagT(1))) = txtBox.Text
                        RaiseEvent InfinitivGeändert()
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Handler for a tense check box, whose Tag is the tense index. After storing the flag, the
    ''' overall check box is recomputed under ZeigeVerb. Without that,
    ''' chkVerbUnregelmäßig_CheckedChanged would push its new state back onto every tense.
    ''' </summary>
    Public Sub chkUnregelmäßigChange(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ZeigeVerb = False AndAlso Me.Verb IsNot Nothing Then
            Dim chkUnre As CheckBox = CType(sender, CheckBox)
            vVerb.Zeiten(CInt(chkUnre.Tag.ToString)).Unregelmäßig = chkUnre.Checked
            ZeigeVerb = True
            Dim AlleUnregelmäßig As Boolean = True
            For Each txtZeit As clstxtZeiten In txtZeiten
                If txtZeit.chkUnregelmäßig.Checked = False Then
                    AlleUnregelmäßig = False
                    Exit For
                End If
            Next
            chkVerbUnregelmäßig.Checked = AlleUnregelmäßig
            ZeigeVerb = False
            RaiseEvent UnregelmäßigGeändert()
        End If
    End Sub

    ''' <summary>
    ''' Stores the language, translator and special-character helper, translates the control's own
    ''' captions, and then rebuilds the fields. Sonderzeichen has to be assigned before the rebuild,
    ''' because NeueTextBox wires handlers to it.
    ''' </summary>
    Public Sub ZeigeTextFelder(ByRef Sprachart As clsSprachArt, ByVal Übersetzen As dllSprache.clsÜbersetzen, ByRef Sonderzeichen As clsSonderzeichenAnzeigen)
        Me.Sprachart = Sprachart
        Me.Übersetzen = Übersetzen
        Me.Sonderzeichen = Sonderzeichen
        Übersetzen.ÜbersetzeControl(Me)
        ZeigeTextFelder()
    End Sub

    ''' <summary>
    ''' (Re)builds the fields for Sprachart: a label and a box per infinitive, then for each tense
    ''' one box per person and a check box, on a tab page of its own when the tense has more than
    ''' one person, else in a row of tlpEinzelneZeit.
    ''' </summary>
    Private Sub ZeigeTextFelder()
        tlpInfinitive.Controls.Clear()
        tlpEinzelneZeit.Controls.Clear()
        tbcZeiten.TabPages.Clear()
        ' The boxes take the second column and stretch across it.
        tlpInfinitive.ColumnCount = 2
        ' The style is added only when fewer than two exist, so repeated rebuilds do not pile up
        ' column styles.
        If tlpInfinitive.ColumnStyles.Count < 2 Then tlpInfinitive.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        ReDim txtInfinitive(Sprachart.Infinitive.Count - 1)
        For i As Integer = 0 To Sprachart.Infinitive.Count - 1
            tlpInfinitive.Controls.Add(NeuesLabel(Übersetzen.Übersetze(Sprachart.Infinitive(i))), 0, i)
            txtInfinitive(i) = NeueTextBox("I|" & i)
            tlpInfinitive.Controls.Add(txtInfinitive(i), 1, i)
        Next
        ReDim txtZeiten(Sprachart.Zeiten.Count - 1)
        Dim Zeilen As Integer = 0
        For t As Integer = 0 To Sprachart.Zeiten.Count - 1
            Dim Zeit As clsZeit = Sprachart.Zeiten(t)
            txtZeiten(t) = New clstxtZeiten
            With txtZeiten(t)
                ReDim .txtPersonen(Zeit.AnzahlPersonen - 1)
                For p As Integer = 0 To Zeit.AnzahlPersonen - 1
                    .txtPersonen(p) = NeueTextBox("Z|" & t & "|" & p)
                Next
                .chkUnregelmäßig = New CheckBox With {.Tag = t, .AutoSize = True, .Text = Übersetzen.Übersetze("Unregelmäßig")}
                AddHandler .chkUnregelmäßig.CheckedChanged, AddressOf chkUnregelmäßigChange
                If Zeit.AnzahlPersonen > 1 Then
                    Dim Seite As New TabPage(Zeit.Name) With {.Tag = t}
                    tbcZeiten.TabPages.Add(Seite)
                    ' "leer" means the persons have no labels.
                    Dim Namen() As String = If(Zeit.PersonenNamen = "leer", New String() {}, Zeit.PersonenNamen.Split("|"c))
                    ' Math.Min leaves extra boxes unlabelled when there are fewer names than
                    ' persons, and it ignores surplus names.
                    For p As Integer = 0 To Math.Min(Namen.Length, Zeit.AnzahlPersonen) - 1
                        Dim Label As Label = NeuesLabel(Namen(p))
                        Label.Location = New Point(3, 6 + p * 26)
                        Seite.Controls.Add(Label)
                        .LängsterLabel = Math.Max(.LängsterLabel, Label.PreferredWidth)
                    Next
                    ' The boxes start right of the widest label, so that they line up.
                    For p As Integer = 0 To Zeit.AnzahlPersonen - 1
                        .txtPersonen(p).Location = New Point(.LängsterLabel + 6, 3 + p * 26)
                        ' The box starts at LängsterLabel + 6, so subtracting LängsterLabel + 9
                        ' leaves a 3-pixel margin on the right.
                        .txtPersonen(p).Width = Seite.ClientSize.Width - .LängsterLabel - 9
                        .txtPersonen(p).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                        Seite.Controls.Add(.txtPersonen(p))
                    Next
                    .chkUnregelmäßig.Location = New Point(.LängsterLabel + 6, 3 + Zeit.AnzahlPersonen * 26)
                    Seite.Controls.Add(.chkUnregelmäßig)
                    ' Zeilen counts the rows of the tallest page: its persons plus one row for the
                    ' check box.
                    Zeilen = Math.Max(Zeilen, Zeit.AnzahlPersonen + 1)
                Else
                    ' Each single-person tense adds exactly three controls, so the count divided
                    ' by 3 is the next free row. After two such tenses, 6 controls give row 2.
                    Dim Zeile As Integer = tlpEinzelneZeit.Controls.Count \ 3
                    tlpEinzelneZeit.Controls.Add(NeuesLabel(Zeit.Name), 0, Zeile)
                    tlpEinzelneZeit.Controls.Add(.txtPersonen(0), 1, Zeile)
                    tlpEinzelneZeit.Controls.Add(.chkUnregelmäßig, 2, Zeile)
                End If
            End With
        Next
        tbcZeiten.Visible = tbcZeiten.TabCount > 0
        ' The height of the tab row is known once the tab control has its handle.
        Dim Griff As IntPtr = tbcZeiten.Handle
        ' The outer height minus the display-area height is the space taken by the tabs and
        ' border. Adding 26 pixels per row plus 6 fits the tallest page. For 6 persons, Zeilen is
        ' 7, so the display area becomes 188 pixels.
        tbcZeiten.Height = tbcZeiten.Height - tbcZeiten.DisplayRectangle.Height + Zeilen * 26 + 6
    End Sub

    ''' <summary>
    ''' Each box validates through TextBoxValidate. It also reports focus to the special-character
    ''' helper, which receives its key presses for inserting characters.
    ''' </summary>
    Private Function NeueTextBox(ByVal Tag As String) As TextBox
        Dim Box As New TextBox With {.Tag = Tag, .Anchor = AnchorStyles.Left Or AnchorStyles.Right}
        AddHandler Box.Validating, AddressOf TextBoxValidate
        AddHandler Box.GotFocus, AddressOf Sonderzeichen.TextGotFocus
        AddHandler Box.KeyDown, Sub(sender, e) Sonderzeichen.SonderzeichenEinfügen(e)
        Return Box
    End Function

    Private Function NeuesLabel(ByVal Text As String) As Label
        Return New Label With {.Text = Text, .AutoSize = True, .Margin = New Padding(3, 6, 3, 0)}
    End Function

    ''' <summary>
    ''' Ticking the overall box sets every tense check box. ZeigeVerb is held so
    ''' chkUnregelmäßigChange ignores those changes, and the verb is updated once through its
    ''' Unregelmäßig property.
    ''' </summary>
    Private Sub chkVerbUnregelmäßig_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVerbUnregelmäßig.CheckedChanged
        If Me.ZeigeVerb = False AndAlso Me.Verb IsNot Nothing Then
            Me.ZeigeVerb = True
            For Each txtZeit As clstxtZeiten In txtZeiten
                txtZeit.chkUnregelmäßig.Checked = chkVerbUnregelmäßig.Checked
            Next
            Me.ZeigeVerb = False
            Me.Verb.Unregelmäßig = chkVerbUnregelmäßig.Checked
            RaiseEvent UnregelmäßigGeändert()
        End If
    End Sub

    ''' <summary>
    ''' Switches all boxes between read-only and editable. The check boxes are disabled instead,
    ''' since they have no read-only mode. The null checks allow this property to be set before any
    ''' fields are built.
    ''' </summary>
    Public WriteOnly Property NurLesen() As Boolean
        Set(ByVal value As Boolean)
            If Me.txtInfinitive IsNot Nothing Then
                For Each txtInf As TextBox In Me.txtInfinitive
                    txtInf.ReadOnly = value
                Next
            End If
            If Me.txtZeiten IsNot Nothing Then
                For Each txtZeit As clstxtZeiten In Me.txtZeiten
                    txtZeit.chkUnregelmäßig.Enabled = Not value
                    For Each txtP As TextBox In txtZeit.txtPersonen
                        txtP.ReadOnly = value
                    Next
                Next
            End If
            Me.chkVerbUnregelmäßig.Enabled = Not value
        End Set
    End Property

    Private Sub tbcZeiten_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbcZeiten.SelectedIndexChanged
        If Me.tbcZeiten.SelectedTab IsNot Nothing Then
            ' The tab's Tag holds the tense index set when the page was built. The first person
            ' box of that tense gets focus when the tab is selected.
            Me.txtZeiten(CInt(Me.tbcZeiten.SelectedTab.Tag)).txtPersonen(0).Focus()
        End If
    End Sub

End Class
