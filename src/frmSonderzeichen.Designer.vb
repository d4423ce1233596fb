<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSonderzeichen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tlpSonderzeichenAusland = New System.Windows.Forms.TableLayoutPanel
        Me.lblAusland = New System.Windows.Forms.Label
        Me.lblHost = New System.Windows.Forms.Label
        Me.tlpSonderzeichenHost = New System.Windows.Forms.TableLayoutPanel
        Me.SuspendLayout()
        '
        'tlpSonderzeichenAusland
        '
        Me.tlpSonderzeichenAusland.AutoSize = True
        Me.tlpSonderzeichenAusland.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpSonderzeichenAusland.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tlpSonderzeichenAusland.ColumnCount = 2
        Me.tlpSonderzeichenAusland.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpSonderzeichenAusland.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpSonderzeichenAusland.Location = New System.Drawing.Point(2, 18)
        Me.tlpSonderzeichenAusland.Margin = New System.Windows.Forms.Padding(2)
        Me.tlpSonderzeichenAusland.Name = "tlpSonderzeichenAusland"
        Me.tlpSonderzeichenAusland.RowCount = 1
        Me.tlpSonderzeichenAusland.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpSonderzeichenAusland.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.tlpSonderzeichenAusland.Size = New System.Drawing.Size(3, 2)
        Me.tlpSonderzeichenAusland.TabIndex = 9
        '
        'lblAusland
        '
        Me.lblAusland.AutoSize = True
        Me.lblAusland.Location = New System.Drawing.Point(4, 2)
        Me.lblAusland.Margin = New System.Windows.Forms.Padding(2)
        Me.lblAusland.Name = "lblAusland"
        Me.lblAusland.Size = New System.Drawing.Size(0, 13)
        Me.lblAusland.TabIndex = 0
        '
        'lblHost
        '
        Me.lblHost.AutoSize = True
        Me.lblHost.Location = New System.Drawing.Point(4, -3)
        Me.lblHost.Margin = New System.Windows.Forms.Padding(2)
        Me.lblHost.Name = "lblHost"
        Me.lblHost.Size = New System.Drawing.Size(0, 13)
        Me.lblHost.TabIndex = 11
        '
        'tlpSonderzeichenHost
        '
        Me.tlpSonderzeichenHost.AutoSize = True
        Me.tlpSonderzeichenHost.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpSonderzeichenHost.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tlpSonderzeichenHost.ColumnCount = 2
        Me.tlpSonderzeichenHost.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpSonderzeichenHost.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpSonderzeichenHost.Location = New System.Drawing.Point(2, 21)
        Me.tlpSonderzeichenHost.Margin = New System.Windows.Forms.Padding(2)
        Me.tlpSonderzeichenHost.Name = "tlpSonderzeichenHost"
        Me.tlpSonderzeichenHost.RowCount = 1
        Me.tlpSonderzeichenHost.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpSonderzeichenHost.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 1.0!))
        Me.tlpSonderzeichenHost.Size = New System.Drawing.Size(3, 2)
        Me.tlpSonderzeichenHost.TabIndex = 12
        Me.tlpSonderzeichenHost.Visible = False
        '
        'frmSonderzeichen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(210, 224)
        Me.Controls.Add(Me.tlpSonderzeichenHost)
        Me.Controls.Add(Me.lblHost)
        Me.Controls.Add(Me.tlpSonderzeichenAusland)
        Me.Controls.Add(Me.lblAusland)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(20000, 20000)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSonderzeichen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "lblSonderzeichen"
        Me.Text = "Sonderzeichen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlpSonderzeichenAusland As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblAusland As System.Windows.Forms.Label
    Friend WithEvents lblHost As System.Windows.Forms.Label
    Friend WithEvents tlpSonderzeichenHost As System.Windows.Forms.TableLayoutPanel
End Class
