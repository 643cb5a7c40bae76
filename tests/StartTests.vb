''' <summary>
''' Checks what the program leaves behind on a first start and on exit, with each test building its
''' form through StartFresh inside Run. The first test checks the window title, three mailbox
''' folders with empty index files, the attach folder, mail.ini, address.txt and filter.def, and a
''' tree whose root holds the three boxes. The second closes the form at once, then reads the VB
''' settings store and checks that the html temp and mail folders are gone.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartCreatesMailStoreAndTree()
        Run(Sub()
                Dim f = StartFresh()
                Assert.Equal("vmgViewer [試用版]", f.Text)
                Dim mail = Path.Combine(ExePath, "mail")
                For Each box In {"!!!受信箱", "!!!送信箱", "!!ごみ箱"}
                    ' FileInfo.Length is a Long, hence 0L; a missing Folder.idx makes Length
                    ' throw, so this fails whether a box is absent or non-empty.
                    Assert.Equal(0L, New FileInfo(Path.Combine(mail, box, "Folder.idx")).Length)
                Next
                Assert.True(Directory.Exists(Path.Combine(mail, "attach")))
                ' The whole file must be exactly these two lines in this order, not just contain
                ' them.
                Assert.Equal({"0", "3"}, File.ReadAllLines(Path.Combine(mail, "mail.ini")))
                Assert.True(File.Exists(Path.Combine(mail, "address.txt")))
                Assert.True(File.Exists(Path.Combine(mail, "filter.def")))
                Dim root = f.TreeView1.Nodes(0)
                Assert.Equal("vmgViewer", root.Text)
                Assert.Equal({"受信箱", "送信箱", "ごみ箱"}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
                f.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub ExitSavesSettingsAndRemovesTrialStore()
        Run(Sub()
                Dim f = StartFresh()
                f.Close()
                Pump()
                ' The settings are read only after Close and Pump, so these checks depend on the
                ' close path having already written them.
                Assert.NotEqual("", GetSetting("vmgViewer", "Settings", "MainX", ""))
                Assert.Equal("1.46", GetSetting("vmgViewer", "Settings", "Version", ""))
                Assert.False(Directory.Exists(Path.Combine(ExePath, "html", "temp")))
                Assert.False(Directory.Exists(Path.Combine(ExePath, "mail")))
            End Sub)
    End Sub

End Class
