Imports System.Threading

Public Class SmallFormTests

    ' 起動パスワードを設定した設定ストア（frmOption の O.K と同じ保存の仕方）
    Private Shared Sub StorePassword(ByVal pw As String)
        ' ResetStore runs before the writes. The flag and the password, encrypted with the key
        ' "vmgViewer", go under the same Option keys that OptionsSetPasswordSavedEncrypted reads
        ' back and decrypts with that key.
        ResetStore()
        SaveSetting("vmgViewer", "Option", "Security", "on")
        SaveSetting("vmgViewer", "Option", "SecPass", EncryptString(pw, "vmgViewer"))
    End Sub

    ' Acts on the next modal window from its own message loop: Mono fires no timer tick while a
    ' tick is running, so a window that opens another modal one must not be answered in the tick.
    Private Shared Sub Later(ByVal act As Action(Of Form))
        ' Because the act is queued with BeginInvoke, the callback returns at once and the act
        ' runs later on the dialog's own loop.
        OnDialog(Sub(dlg) dlg.BeginInvoke(New MethodInvoker(Sub() act(dlg))))
    End Sub

    <Fact>
    Public Sub RebuildShowsProgressWindow()
        Run(Sub()
                Dim f = StartFresh()
                ' The rebuild runs on the UI thread: what frmRun shows is read when it repaints the
                ' main window.
                Dim seen As New List(Of String)
                ' For every open frmRun the handler records the label's first line, the progress
                ' bar's visibility and the window size. For example, a label "A" & vbCr & "B" on a
                ' hidden bar at 270x105 gives "A|False|{Width=270, Height=105}".
                AddHandler f.Paint, Sub()
                                        For Each r In Application.OpenForms.OfType(Of frmRun)()
                                            seen.Add(r.Label1.Text.Split(CChar(vbCr))(0) & "|" & r.ProgressBar1.Visible & "|" & r.Size.ToString())
                                        Next
                                    End Sub
                ' The rebuild ends before PerformClick returns, so the asserts below see both what
                ' was painted during the rebuild and that frmRun is gone afterwards.
                f.menuRebuild.PerformClick()
                Assert.Contains("インデックスを再構築しています．．．|False|{Width=270, Height=105}", seen)
                Assert.Empty(Application.OpenForms.OfType(Of frmRun)())
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingShowsClosingWindow()
        Run(Sub()
                Dim f = StartFresh()
                f.Close()
                ' Last picks the most recently opened frmClose if several exist. Closing the main
                ' form must leave it visible.
                Dim c = Application.OpenForms.OfType(Of frmClose)().Last()
                Assert.True(c.Visible)
                Assert.StartsWith("vmgViewerを終了しています", c.Label1.Text)
                ' MainX is read with an empty default, so a non-empty value shows that a window
                ' position was saved during closing.
                Assert.NotEqual("", GetSetting("vmgViewer", "Settings", "MainX", ""))
                ' The list is copied first because closing forms changes OpenForms while it is
                ' being enumerated.
                For Each c In Application.OpenForms.OfType(Of frmClose)().ToList()
                    c.Close()
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub StartupPasswordRefusesWrongAndOpensWithRight()
        Run(Sub()
                StorePassword("tora7")
                ' Later is used because each Button1 click here raises a message box from inside
                ' the password dialog. The wrong entry tora8 comes first, then the stored tora7.
                Later(Sub(dlg)
                          Dim p = CType(dlg, frmSecPass)
                          p.TextBox1.Text = "tora8"
                          p.Button1.PerformClick()
                          p.TextBox1.Text = "tora7"
                          p.Button1.PerformClick()
                      End Sub)
                ' One OK answer for the single error message that the wrong password raises.
                OnMessage(DialogResult.OK)
                Dim f = StartMain()
                ' Index 1 is the second recorded message. The error text ends in two full-width
                ' spaces and has to match exactly.
                Assert.Equal("エラー: パスワードが違います。　　", Messages(1))
                Assert.True(f.Visible)
                f.Close()
            End Sub)
    End Sub

    ' キャンセルは VB の End でプログラムを終わらせるので、本物の exe を子プロセスで起動して確かめる。
    <Fact>
    Public Sub StartupPasswordCancelEndsProgram()
        Run(Sub()
                StorePassword("tora7")
                Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vmgViewer.exe")
                ' xdotool finds windows by ASCII names only: the child's window is the new one.
                Dim before = Xdo("search --onlyvisible --name vmgViewer").Split(CChar(vbLf))
                ' The exe path is quoted so that a base folder containing spaces stays one
                ' argument to mono. UseShellExecute must be False for EnvironmentVariables to
                ' apply.
                Dim psi = New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False}
                ' The child reads the settings store the test host writes (Mono keeps it under this folder).
                psi.EnvironmentVariables("HOME") = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                Dim child = Process.Start(psi)
                Try
                    Dim win = ""
                    ' Polls up to 150 times at 200 ms, about 30 seconds, for a visible vmgViewer
                    ' window that was not in the earlier list. FirstOrDefault gives Nothing while
                    ' none is found, and in VB Nothing compares equal to "".
                    For i = 1 To 150
                        win = Xdo("search --onlyvisible --name vmgViewer").Split(CChar(vbLf)).Except(before).FirstOrDefault()
                        If win <> "" Then Exit For
                        Thread.Sleep(200)
                    Next
                    Assert.NotEqual("", win)
                    ' Focus is synced before Escape is sent, so the key reaches the child's
                    ' password window rather than another window.
                    Xdo("windowfocus --sync " & win)
                    Xdo("key Escape")
                    ' The child must exit within 20 seconds with exit code 0.
                    Assert.True(child.WaitForExit(20000))
                    Assert.Equal(0, child.ExitCode)
                Finally
                    ' After a failed assert the child may still be running; it is killed so it
                    ' does not outlive the test.
                    If Not child.HasExited Then child.Kill()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub OptionsSetPasswordSavedEncrypted()
        Run(Sub()
                Dim f = StartFresh()
                Later(Sub(dlg)
                          Dim o = CType(dlg, frmOption)
                          ' Control.OnClick is protected, so CallPrivate raises CheckBox2's click
                          ' by reflection, and Button1 is pressed after it. Because of Later, this
                          ' runs once the options dialog is showing.
                          CallPrivate(o.CheckBox2, "OnClick", EventArgs.Empty)
                          o.Button1.PerformClick()
                      End Sub)
                ' The security dialog that follows is answered with the same password in both
                ' boxes.
                OnDialog(Sub(dlg)
                             Dim s = CType(dlg, frmSecurity)
                             s.TextBox1.Text = "tora7"
                             s.TextBox2.Text = "tora7"
                             s.Button1.PerformClick()
                         End Sub)
                f.menuOption.PerformClick()
                Assert.Equal("on", GetSetting("vmgViewer", "Option", "Security", ""))
                Dim stored = GetSetting("vmgViewer", "Option", "SecPass", "")
                ' The stored value must differ from the plain text yet decrypt back to it with the
                ' key "vmgViewer".
                Assert.NotEqual("tora7", stored)
                Assert.Equal("tora7", DecryptString(stored, "vmgViewer"))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub RegistrationRefusesWrongCodeAndEmptyMail()
        Run(Sub()
                Dim f = StartFresh()
                ' Button1 is pressed once with a name and a wrong code but no mail, and again
                ' after a mail address is added; both are refused. Button2 then leaves the dialog.
                Later(Sub(dlg)
                          Dim r = CType(dlg, frmRegist)
                          r.TextBox1.Text = "試験 太郎"
                          r.TextBox3.Text = "wrong-code"
                          r.Button1.PerformClick()
                          r.TextBox2.Text = "taro@example.jp"
                          r.Button1.PerformClick()
                          r.Button2.PerformClick()
                      End Sub)
                ' Two OK answers, one for each refused Button1 click, matching the count of two
                ' checked below.
                OnMessage(DialogResult.OK)
                OnMessage(DialogResult.OK)
                f.menuRegist.PerformClick()
                Assert.Equal(2, Messages.Where(Function(m) m = "エラー: メールアドレスまたは登録コードが正しくありません。　　").Count())
                Assert.Equal("vmgViewer [試用版]", f.Text)
                ' After both refusals the title keeps the trial mark, optRegist stays "OFF", and
                ' neither the mail address nor the code is saved.
                Assert.Equal("OFF", optRegist)
                Assert.Equal("", GetSetting("vmgViewer", "Settings", "MailAddress", ""))
                Assert.Equal("", GetSetting("vmgViewer", "Settings", "RegistCode", ""))
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub VersionShowsNameAndVersion()
        Run(Sub()
                Dim f = StartFresh()
                Dim shown = ""
                OnDialog(Sub(dlg)
                             Dim a = CType(dlg, frmAbout)
                             ' Label1 and Label2 are joined with one space, and the result must
                             ' equal the whole expected string.
                             shown = a.Label1.Text & " " & a.Label2.Text
                             a.Button1.PerformClick()
                         End Sub)
                f.menuVersion.PerformClick()
                Assert.Equal("vmgViewer バージョン 1.4.6", shown)
                f.Close()
            End Sub)
    End Sub

End Class
