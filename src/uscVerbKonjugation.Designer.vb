<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscVerbKonjugation
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tlpVerb = New System.Windows.Forms.TableLayoutPanel
        Me.Label1 = New System.Windows.Forms.Label
        Me.tlpInfinitive = New System.Windows.Forms.TableLayoutPanel
        Me.Label2 = New System.Windows.Forms.Label
        Me.tlpEinzelneZeit = New System.Windows.Forms.TableLayoutPanel
        Me.tbcZeiten = New System.Windows.Forms.TabControl
        Me.chkVerbUnregelmäßig = New System.Windows.Forms.CheckBox
        Me.erpInfinitv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tlpVerb.SuspendLayout()
        CType(Me.erpInfinitv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlpVerb
        '
        Me.tlpVerb.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpVerb.AutoSize = True
        Me.tlpVerb.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpVerb.BackColor = System.Drawing.SystemColors.Control
        Me.tlpVerb.ColumnCount = 1
        Me.tlpVerb.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpVerb.Controls.Add(Me.Label1, 0, 0)
        Me.tlpVerb.Controls.Add(Me.tlpInfinitive, 0, 1)
        Me.tlpVerb.Controls.Add(Me.Label2, 0, 2)
        Me.tlpVerb.Controls.Add(Me.tlpEinzelneZeit, 0, 3)
        Me.tlpVerb.Controls.Add(Me.tbcZeiten, 0, 4)
        Me.tlpVerb.Controls.Add(Me.chkVerbUnregelmäßig, 0, 5)
        Me.tlpVerb.Enabled = False
        Me.tlpVerb.Location = New System.Drawing.Point(0, 0)
        Me.tlpVerb.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpVerb.Name = "tlpVerb"
        Me.tlpVerb.RowCount = 6
        Me.tlpVerb.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpVerb.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpVerb.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpVerb.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpVerb.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpVerb.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tlpVerb.Size = New System.Drawing.Size(218, 233)
        Me.tlpVerb.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Tag = "lblInfinitive"
        '
        'tlpInfinitive
        '
        Me.tlpInfinitive.AutoSize = True
        Me.tlpInfinitive.BackColor = System.Drawing.SystemColors.Control
        Me.tlpInfinitive.ColumnCount = 1
        Me.tlpInfinitive.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpInfinitive.Location = New System.Drawing.Point(0, 13)
        Me.tlpInfinitive.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.tlpInfinitive.Name = "tlpInfinitive"
        Me.tlpInfinitive.RowCount = 1
        Me.tlpInfinitive.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpInfinitive.Size = New System.Drawing.Size(0, 0)
        Me.tlpInfinitive.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 13)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Tag = "lblKonjugationen"
        '
        'tlpEinzelneZeit
        '
        Me.tlpEinzelneZeit.AutoSize = True
        Me.tlpEinzelneZeit.BackColor = System.Drawing.SystemColors.Control
        Me.tlpEinzelneZeit.ColumnCount = 3
        Me.tlpEinzelneZeit.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpEinzelneZeit.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpEinzelneZeit.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tlpEinzelneZeit.Location = New System.Drawing.Point(0, 26)
        Me.tlpEinzelneZeit.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpEinzelneZeit.Name = "tlpEinzelneZeit"
        Me.tlpEinzelneZeit.RowCount = 1
        Me.tlpEinzelneZeit.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpEinzelneZeit.Size = New System.Drawing.Size(0, 0)
        Me.tlpEinzelneZeit.TabIndex = 1
        '
        'tbcZeiten
        '
        Me.tbcZeiten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcZeiten.Location = New System.Drawing.Point(0, 26)
        Me.tbcZeiten.Margin = New System.Windows.Forms.Padding(0)
        Me.tbcZeiten.Multiline = True
        Me.tbcZeiten.Name = "tbcZeiten"
        Me.tbcZeiten.SelectedIndex = 0
        Me.tbcZeiten.Size = New System.Drawing.Size(218, 184)
        Me.tbcZeiten.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tbcZeiten.TabIndex = 2
        '
        'chkVerbUnregelmäßig
        '
        Me.chkVerbUnregelmäßig.AutoSize = True
        Me.chkVerbUnregelmäßig.Location = New System.Drawing.Point(3, 210)
        Me.chkVerbUnregelmäßig.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.chkVerbUnregelmäßig.Name = "chkVerbUnregelmäßig"
        Me.chkVerbUnregelmäßig.Size = New System.Drawing.Size(127, 17)
        Me.chkVerbUnregelmäßig.TabIndex = 3
        Me.chkVerbUnregelmäßig.Tag = "VerbUnregelmäßig"
        Me.chkVerbUnregelmäßig.Text = "Verb ist unregelmäßig"
        Me.chkVerbUnregelmäßig.UseVisualStyleBackColor = True
        '
        'erpInfinitv
        '
        Me.erpInfinitv.ContainerControl = Me
        '
        'uscVerbKonjugation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.tlpVerb)
        Me.Name = "uscVerbKonjugation"
        Me.Size = New System.Drawing.Size(218, 239)
        Me.tlpVerb.ResumeLayout(False)
        Me.tlpVerb.PerformLayout()
        CType(Me.erpInfinitv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlpVerb As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlpInfinitive As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tbcZeiten As System.Windows.Forms.TabControl
    Friend WithEvents chkVerbUnregelmäßig As System.Windows.Forms.CheckBox
    Friend WithEvents erpInfinitv As System.Windows.Forms.ErrorProvider
    Friend WithEvents tlpEinzelneZeit As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
