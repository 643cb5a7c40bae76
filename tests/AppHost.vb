Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms for the tests: every test body runs on one STA thread (WinForms keeps
''' its windows per thread), starts frmMain on an empty settings store and mail folder, and
''' answers the modal windows (message boxes, dialogs) that the program opens.
''' </summary>
Public Module AppHost

    Private ReadOnly work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private ReadOnly answers As New Queue(Of Action(Of Form))
    Private ReadOnly shown As New List(Of String)
    Private WithEvents ticker As Windows.Forms.Timer
    Private worker As Thread

    ''' <summary>Texts of the message boxes answered so far (title and message).</summary>
    Public ReadOnly Property Messages() As List(Of String)
        Get
            Return shown
        End Get
    End Property

    Public ReadOnly Property ExePath() As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public Sub Run(ByVal body As Action)
        If worker Is Nothing Then
            ' The program's files beside the exe go beside the test host, which is the exe here.
            Directory.CreateDirectory(Path.Combine(ExePath, "html"))
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "html", "html.css"), Path.Combine(ExePath, "html", "html.css"), True)
            worker = New Thread(Sub()
                                    For Each a In work.GetConsumingEnumerable()
                                        a()
                                    Next
                                End Sub)
            worker.SetApartmentState(ApartmentState.STA)
            worker.IsBackground = True
            worker.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        work.Add(Sub()
                     Try
                         answers.Clear()
                         shown.Clear()
                         body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>Empties the settings store and removes the mail store and html output.</summary>
    Public Sub ResetStore()
        Try
            DeleteSetting("vmgViewer")
        Catch ex As ArgumentException
        End Try
        For Each d In {"mail", Path.Combine("html", "temp")}
            Dim p = Path.Combine(ExePath, d)
            If Directory.Exists(p) Then Directory.Delete(p, True)
        Next
        Module1.frm2 = New frmFind
    End Sub

    ''' <summary>Starts the main window as the program does, on what the store holds now.</summary>
    Public Function StartMain() As frmMain
        If Module1.frm2.IsDisposed Then Module1.frm2 = New frmFind
        Dim f As New frmMain
        ' Mono's X11 driver wants the handle made before Show when Load shows the form itself.
        f.CreateControl()
        f.Show()
        Pump()
        Return f
    End Function

    Public Function StartFresh() As frmMain
        ResetStore()
        Return StartMain()
    End Function

    Public Sub Pump()
        For i = 1 To 5
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>Answers the next modal window: act gets the form and closes it.</summary>
    Public Sub OnDialog(ByVal act As Action(Of Form))
        answers.Enqueue(act)
        If ticker Is Nothing Then
            ticker = New Windows.Forms.Timer With {.Interval = 30}
        End If
        ticker.Start()
    End Sub

    ''' <summary>Answers the next message box with the given button.</summary>
    Public Sub OnMessage(ByVal result As DialogResult)
        OnDialog(Sub(f)
                     f.DialogResult = result
                 End Sub)
    End Sub

    Private Sub ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ticker.Tick
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso f.Visible AndAlso answers.Count > 0 AndAlso f.Tag IsNot ticker Then
                f.Tag = ticker
                shown.Add(f.Text & ": " & MessageText(f))
                Dim act = answers.Dequeue()
                If answers.Count = 0 Then ticker.Stop()
                act(f)
                Exit For
            End If
        Next
    End Sub

    ' Mono's message box draws its text itself and keeps it in a field.
    Private Function MessageText(ByVal f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If field Is Nothing Then Return ""
        Return CStr(field.GetValue(f))
    End Function

    Public Function Xdo(ByVal args As String) As String
        Dim p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim out = p.StandardOutput.ReadToEnd().Trim()
        p.WaitForExit()
        Return out
    End Function

    ''' <summary>Runs act while a modifier key (xdotool's name: ctrl, alt) is held down on the
    ''' keyboard, so that Control.ModifierKeys reads it as the program does.</summary>
    Public Sub Holding(ByVal f As Form, ByVal key As String, ByVal act As Action)
        Xdo("windowfocus --sync " & f.Handle.ToString())
        Xdo("keydown " & key)
        Try
            For i = 1 To 50
                Pump()
                If Control.ModifierKeys <> Keys.None Then Exit For
                Thread.Sleep(20)
            Next
            act()
        Finally
            Xdo("keyup " & key)
            For i = 1 To 50
                Pump()
                If Control.ModifierKeys = Keys.None Then Exit For
                Thread.Sleep(20)
            Next
        End Try
    End Sub

    ''' <summary>Runs act with a desktop opener (xdg-open) on PATH that only records what it is
    ''' handed, and returns that.</summary>
    Public Function OpenedBy(ByVal act As Action) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "vmgViewer.Tests.opener")
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Directory.CreateDirectory(dir)
        Dim opened = Path.Combine(dir, "opened")
        File.WriteAllText(Path.Combine(dir, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & opened & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(dir, "xdg-open") & """").WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", dir & ":" & oldPath)
        Try
            act()
            For i = 1 To 50
                If File.Exists(opened) AndAlso File.ReadAllText(opened) <> "" Then Exit For
                Thread.Sleep(100)
            Next
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
        Return If(File.Exists(opened), File.ReadAllText(opened).Trim(), "")
    End Function

    ''' <summary>Clicks toolbar button i of the main window.</summary>
    Public Sub ClickToolbar(ByVal f As frmMain, ByVal i As Integer)
        CallPrivate(f, "ToolBar1_ButtonClick", f.ToolBar1, New ToolBarButtonClickEventArgs(f.ToolBar1.Buttons(i)))
    End Sub

    ''' <summary>Calls a private member of a form, as its event would.</summary>
    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Dim m = target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Return m.Invoke(target, args)
    End Function

End Module
