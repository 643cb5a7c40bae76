''' <summary>
''' Checks the main window's menus: the four top-level captions in order, the item counts of two
''' context menus, the hint that selecting an item writes to the first status panel, which dialog
''' each of two items opens, and that the help item hands the help file beside the program to the
''' desktop opener.
''' </summary>
Public Class MenuTests

    <Fact>
    Public Sub MenusAreBuiltAndRunTheirHandlers()
        Run(Sub()
                Dim f = StartFresh()
                Assert.Equal({"ファイル(&F)", "編集(&E)", "ツール(&T)", "ヘルプ(&H)"},
                             f.MainMenu1.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
                Assert.Equal(14, f.ContextMenu4.MenuItems.Count)
                Assert.Equal(9, f.ContextMenu2.MenuItems.Count)

                ' PerformSelect raises only the Select event and opens nothing, so the first
                ' status panel can be read straight after to see that item's hint.
                f.menuVersion.PerformSelect()
                Assert.Equal("プログラムのバージョン情報を開きます", f.StatusBar1.Panels(0).Text)
                f.menuFilterSet.PerformSelect()
                Assert.Equal("振り分け設定画面を開きます", f.StatusBar1.Panels(0).Text)

                Dim opened As New List(Of String)
                For Each item In {f.menuVersion, f.menuFilterSet}
                    ' A callback is registered before each click. It records the dialog's type
                    ' name, so the list keeps the order in which the dialogs appeared, and closes
                    ' the dialog so the next click starts from the main window.
                    OnDialog(Sub(dlg)
                                 opened.Add(dlg.GetType().Name)
                                 dlg.Close()
                             End Sub)
                    item.PerformClick()
                Next
                Assert.Equal({"frmAbout", "frmFilter"}, opened)

                ' 目次: the help file that the build puts beside the exe, handed to the desktop opener.
                Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vmgViewer.chm")))
                ' The expected path is built from ExePath, while the existence check above uses
                ' the test host's base folder. OpenedBy performs the click, and its result must
                ' equal that path.
                Assert.Equal(Path.Combine(ExePath, "vmgViewer.chm"), OpenedBy(AddressOf f.menuHelp2.PerformClick))
                f.Close()
            End Sub)
    End Sub

End Class
