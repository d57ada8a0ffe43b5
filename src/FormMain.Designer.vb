<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelVersion = New System.Windows.Forms.Label
        Me.LabelPath = New System.Windows.Forms.Label
        Me.TextBoxPath = New System.Windows.Forms.TextBox
        Me.LabelSearch = New System.Windows.Forms.Label
        Me.TextBoxSearch = New System.Windows.Forms.TextBox
        Me.LabelReplace = New System.Windows.Forms.Label
        Me.TextBoxReplace = New System.Windows.Forms.TextBox
        Me.ButtonPatch = New System.Windows.Forms.Button
        Me.TextBoxResult = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Location = New System.Drawing.Point(12, 12)
        Me.LabelVersion.Name = "LabelVersion"
        '
        'LabelPath
        '
        Me.LabelPath.AutoSize = True
        Me.LabelPath.Location = New System.Drawing.Point(12, 42)
        Me.LabelPath.Name = "LabelPath"
        Me.LabelPath.Text = "Einstellungsdatei:"
        '
        'TextBoxPath
        '
        Me.TextBoxPath.Location = New System.Drawing.Point(130, 39)
        Me.TextBoxPath.Name = "TextBoxPath"
        Me.TextBoxPath.Size = New System.Drawing.Size(440, 20)
        Me.TextBoxPath.TabIndex = 0
        '
        'LabelSearch
        '
        Me.LabelSearch.AutoSize = True
        Me.LabelSearch.Location = New System.Drawing.Point(12, 70)
        Me.LabelSearch.Name = "LabelSearch"
        Me.LabelSearch.Text = "Suchen nach:"
        '
        'TextBoxSearch
        '
        Me.TextBoxSearch.Location = New System.Drawing.Point(130, 67)
        Me.TextBoxSearch.Name = "TextBoxSearch"
        Me.TextBoxSearch.Size = New System.Drawing.Size(200, 20)
        Me.TextBoxSearch.TabIndex = 1
        '
        'LabelReplace
        '
        Me.LabelReplace.AutoSize = True
        Me.LabelReplace.Location = New System.Drawing.Point(12, 98)
        Me.LabelReplace.Name = "LabelReplace"
        Me.LabelReplace.Text = "Ersetzen durch:"
        '
        'TextBoxReplace
        '
        Me.TextBoxReplace.Location = New System.Drawing.Point(130, 95)
        Me.TextBoxReplace.Name = "TextBoxReplace"
        Me.TextBoxReplace.Size = New System.Drawing.Size(200, 20)
        Me.TextBoxReplace.TabIndex = 2
        '
        'ButtonPatch
        '
        Me.ButtonPatch.Location = New System.Drawing.Point(130, 123)
        Me.ButtonPatch.Name = "ButtonPatch"
        Me.ButtonPatch.Size = New System.Drawing.Size(120, 25)
        Me.ButtonPatch.TabIndex = 3
        Me.ButtonPatch.Text = "Patchen"
        '
        'TextBoxResult
        '
        Me.TextBoxResult.Location = New System.Drawing.Point(12, 158)
        Me.TextBoxResult.Multiline = True
        Me.TextBoxResult.Name = "TextBoxResult"
        Me.TextBoxResult.ReadOnly = True
        Me.TextBoxResult.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxResult.Size = New System.Drawing.Size(558, 200)
        Me.TextBoxResult.TabIndex = 4
        '
        'FormMain
        '
        Me.ClientSize = New System.Drawing.Size(584, 370)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.LabelPath)
        Me.Controls.Add(Me.TextBoxPath)
        Me.Controls.Add(Me.LabelSearch)
        Me.Controls.Add(Me.TextBoxSearch)
        Me.Controls.Add(Me.LabelReplace)
        Me.Controls.Add(Me.TextBoxReplace)
        Me.Controls.Add(Me.ButtonPatch)
        Me.Controls.Add(Me.TextBoxResult)
        Me.Name = "FormMain"
        Me.Text = "PatchPrefs1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelPath As System.Windows.Forms.Label
    Friend WithEvents TextBoxPath As System.Windows.Forms.TextBox
    Friend WithEvents LabelSearch As System.Windows.Forms.Label
    Friend WithEvents TextBoxSearch As System.Windows.Forms.TextBox
    Friend WithEvents LabelReplace As System.Windows.Forms.Label
    Friend WithEvents TextBoxReplace As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPatch As System.Windows.Forms.Button
    Friend WithEvents TextBoxResult As System.Windows.Forms.TextBox
End Class
