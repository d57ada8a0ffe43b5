Imports System.IO
Imports System.Text
Imports Xunit

''' <summary>
''' Tests patching two ways: through FormMain's controls, checking what reaches the files on disk,
''' and directly through RegularPatcher.DoReplace, checking the count and the resulting text.
''' </summary>
Public Class PatcherTests

    <Fact>
    Public Sub PatchButtonWritesOnlyTheReplacedValue()
        Dim sPrefs As String = "<?xml version=""1.0""?>" & vbCrLf & "<PREFS><NEWCOMPANY>" & vbCrLf &
            "<ACCESS><![CDATA[Privat]]><PUBLIC><![CDATA[Öffentlich]]></PUBLIC>" & vbCrLf & "</NEWCOMPANY></PREFS>" & vbCrLf
        Dim sPrefsFile As String = Path.GetTempFileName()
        Dim sOtherFile As String = Path.GetTempFileName()
        ' File.WriteAllText writes UTF-8 without a byte order mark, so the form reads Ö correctly
        ' and must write it back the same way.
        File.WriteAllText(sPrefsFile, sPrefs)
        ' This file has the same ACCESS value but no NEWCOMPANY element, and the test expects it
        ' to stay byte for byte as it is.
        File.WriteAllText(sOtherFile, "<PREFS><ACCESS><![CDATA[Privat]]></ACCESS></PREFS>")
        Dim arrOther As Byte() = File.ReadAllBytes(sOtherFile)
        Try
            Using oForm As New FormMain
                oForm.Show()
                oForm.TextBoxSearch.Text = "privat"
                oForm.TextBoxReplace.Text = "Firma"
                oForm.TextBoxPath.Text = sPrefsFile
                oForm.ButtonPatch.PerformClick()
                Assert.Contains("Anzahl Änderungen: 1", oForm.TextBoxResult.Text)
                oForm.TextBoxPath.Text = sOtherFile
                oForm.ButtonPatch.PerformClick()
            End Using
            Assert.Equal(New UTF8Encoding(False).GetBytes(sPrefs.Replace("[Privat]", "[Firma]")), File.ReadAllBytes(sPrefsFile))
            Assert.Equal(arrOther, File.ReadAllBytes(sOtherFile))
        Finally
            File.Delete(sPrefsFile)
            File.Delete(sOtherFile)
        End Try
    End Sub

    <Fact>
    Public Sub DoReplaceReplacesBothValuesAndKeepsTheTextAround()
        Dim sInput As String = "vorher<NEWCOMPANY><ACCESS><![CDATA[Privat]]><PUBLIC><![CDATA[PRIVAT]]></PUBLIC></NEWCOMPANY>nachher"
        Dim oPatcher As New RegularPatcher
        ' The search is case-insensitive, so both Privat and PRIVAT count, giving 2.
        Assert.Equal(2, oPatcher.DoReplace(sInput, "privat", "Alle"))
        Assert.Equal(sInput.Replace("[Privat]", "[Alle]").Replace("[PRIVAT]", "[Alle]"), oPatcher.NewText)
    End Sub
End Class
