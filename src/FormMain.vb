Imports System.IO
Imports System.Text

Public Class FormMain

    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        LabelVersion.Text = "Installierte Version: " & New ACTApplication().Version
    End Sub

    Private Sub ButtonPatch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPatch.Click
        Dim sPath As String = TextBoxPath.Text
        If sPath = "" OrElse Not File.Exists(sPath) Then
            MsgBox("Bitte geben Sie eine vorhandene Einstellungsdatei an." & vbCrLf & sPath, MsgBoxStyle.Exclamation)
            Return
        End If

        ' The host program keeps its preferences while it runs and would overwrite the change.
        Dim oACTApplication As New ACTApplication
        If oACTApplication.IsACTRunning() Then
            MsgBox("Das CRM-Programm läuft noch. Bitte beenden Sie es zuerst und patchen Sie dann erneut.", MsgBoxStyle.Exclamation)
            oACTApplication.BringToFront()
            Return
        End If

        ' A file without a byte order mark is read as UTF-8 and written back without one.
        Dim sText As String
        Dim oEncoding As Encoding
        Using oReader As New StreamReader(sPath, New UTF8Encoding(False), True)
            sText = oReader.ReadToEnd()
            oEncoding = oReader.CurrentEncoding
        End Using

        Dim oPatcher As New RegularPatcher
        Dim iChanges As Integer = oPatcher.DoReplace(sText, TextBoxSearch.Text, TextBoxReplace.Text)
        TextBoxResult.Text = oPatcher.Result
        ' NewText is empty when nothing matched, so only a change is written.
        If iChanges > 0 Then File.WriteAllText(sPath, oPatcher.NewText, oEncoding)
    End Sub

End Class
