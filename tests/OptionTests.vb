''' <summary>
''' Drives the options dialog end to end. The first opening reads the folder box, changes choices,
''' answers the folder browser and the confirmation message, changes the mail folder and confirms
''' with O.K. A second opening is simply cancelled. After the main window closes and messages are
''' pumped, the test checks the shortened folder text, the change notice and four values saved in
''' the Option section of the settings store.
''' </summary>
Public Class OptionTests

    <Fact>
    Public Sub OptionsShowFolderSaveForNextStartAndChangeFolder()
        Run(Sub()
                Dim f = StartFresh()
                ' A fixed temp root with a space in one folder name. It is deleted only after
                ' every assert passes, so a failed run may leave it behind; CreateDirectory does
                ' not fail when the folder already exists.
                Dim root = Path.Combine(Path.GetTempPath(), "vmgViewer.Tests.options")
                Dim newDir = Path.Combine(root, "new mail store folder", "vmg")
                Directory.CreateDirectory(newDir)
                Dim shown As String = Nothing
                Dim changed As String = Nothing
                OnDialog(Sub(dlg)
                             Dim o = CType(dlg, frmOption)
                             shown = o.TextBox1.Text
                             o.RadioButton2.Checked = True
                             o.CheckBox6.Checked = True
                             o.CheckBox1.Checked = True
                             ' This handler is registered inside the options callback so that it
                             ' answers the folder browser opened by Button3. The changed folder
                             ' text asserted below shows that the path set on the main form's
                             ' FolderBrowserDialog1 is the one used.
                             OnDialog(Sub(b)
                                          f.FolderBrowserDialog1.SelectedPath = newDir
                                          b.DialogResult = DialogResult.OK
                                      End Sub)
                             OnMessage(DialogResult.OK)
                             ' 変更と O.K は、次の画面に答えられるようこの応答の後で押す
                             o.BeginInvoke(Sub()
                                               o.Button3.PerformClick()
                                               changed = o.TextBox1.Text
                                               o.Button1.PerformClick()
                                           End Sub)
                         End Sub)
                f.menuOption.PerformClick()
                ' O.K が Security "off" を保存した後も開き直せる
                OnDialog(Sub(dlg) dlg.DialogResult = DialogResult.Cancel)
                f.menuOption.PerformClick()
                f.Close()
                Pump()
                ' shown holds the folder box as it first opened: under 40 characters and ending
                ' with the program folder's name.
                Assert.True(shown.Length < 40 AndAlso shown.EndsWith(Path.GetFileName(ExePath)), shown)
                ' 40 文字に収まるよう中ほどを省く
                Assert.Equal(newDir.Substring(0, 32) & ".../vmg", changed)
                Assert.Contains(Messages, Function(m) m.StartsWith("インフォメーション: メールの保存先が変更されました。"))
                ' Read only after the main window has closed and messages were pumped, so values
                ' written while closing are also in place. Select keeps key order, so each value
                ' is compared with its own key.
                Assert.Equal({"docomo", "1", "1", newDir}, {"EmojiType", "ToolbarType", "VmgType", "MailPath"}.Select(Function(k) GetSetting("vmgViewer", "Option", k)))
                Directory.Delete(root, True)
            End Sub)
    End Sub

End Class
