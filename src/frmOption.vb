' Options dialog that loads the program's shared opt settings into its controls, lets the user
' edit them, and on O.K writes each one back to the shared variables and to the "Option" section
' that SaveSetting keeps under the executing assembly's name. Cancel writes nothing to the
' registry. The print header checkboxes update optPrintHead and optPrintH1-5 as they are clicked,
' and Button8 runs printSub while those unsaved values are in place, so the open-time copies kept
' in savePrint are restored on Cancel. On O.K the mail folder, the subject settings and the colors
' are compared with their open-time or displayed values to decide whether to inform the user or
' raise optReturn and optReturn2. The password option is handed to frmSecurity, and its result is
' read back through optSecurity.
Option Strict Off
Option Explicit On
Public Class frmOption
	Inherits System.Windows.Forms.Form

#Region "ｸﾗｽ内定数&変数宣言"
    ''' <summary>
    ''' Value of optSubject at open; O.K compares it with the new value to decide whether to raise
    ''' optReturn.
    ''' </summary>
    Dim saveSubject As String       '件名にメールの本文を使用する。
    ''' <summary>
    ''' Value of optSubjectByte at open, compared the same way as saveSubject.
    ''' </summary>
    Dim saveSubjectByte As String   '件名に使用するバイト数
    ''' <summary>
    ''' Six entries in the order optPrintHead, optPrintH1 to optPrintH5, filled at the end of load
    ''' and restored by Cancel.
    ''' </summary>
    Dim savePrint() As String       '印刷ヘッダ（キャンセル時に戻す）
    ''' <summary>
    ''' Full folder path, while TextBox1 only shows a shortened copy; O.K writes it to the MailPath
    ''' key when it differs from the parent of MailPath.
    ''' </summary>
    Dim savePath As String          'メールの保存先
    ''' <summary>
    ''' True after Default and until a color is picked; O.K then blanks the six color keys instead
    ''' of storing RGB numbers.
    ''' </summary>
    Dim colorFlg As Boolean         '色のデフォルト設定ON/OFF
#End Region

#Region "フォームの初期化/終了処理"
    ''' <summary>
    ''' Each Select Case below maps a stored string onto a control; a value matching no Case leaves
    ''' that control as the designer set it.
    ''' </summary>
    Private Sub frmOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Drops the last path segment, e.g. "C:\data\mail" gives "C:\data".
        savePath = Strings.Left(MailPath, InStrRev(MailPath, IO.Path.DirectorySeparatorChar) - 1)
        TextBox1.Text = savePath
        ' Restores the tab that was open when the form last closed; frmOption_Closed writes it.
        TabControl1.SelectedIndex = svTabPageNo

        '一旦フォルダパスをフォルダ名のみの文字列に変換する。
        Dim PTHDATA As String
        ' A buffer of 260 null characters, the Windows MAX_PATH size, for PathCompactPathEx to
        ' write into.
        PTHDATA = New String(vbNullChar, 260)

        '**************************************
        'フォームの初期表示を行う
        '***************************************

        PathCompactPathEx(PTHDATA, TextBox1.Text, 40, 0)
        ' The shortened text, fitted to 40 characters counting the terminator, replaces only the
        ' display; savePath keeps the full path for O.K.
        TextBox1.Text = PTHDATA


        'エミュレーター型番表示
        Select Case optModel
            Case "SH"
                ' Indexes 0-3 must match both the item order in ComboBox1 and the mapping in O.K.
                ComboBox1.SelectedIndex = 0
            Case "SH3G"
                ComboBox1.SelectedIndex = 1
            Case "SA"
                ComboBox1.SelectedIndex = 2
            Case "TO"
                ComboBox1.SelectedIndex = 3
        End Select

        '絵文字表示
        Select Case optEmoji
            Case "vodafone"
                ' One of three emoji sets; O.K treats any state other than the first two buttons
                ' as the third.
                RadioButton1.Checked = True
            Case "docomo"
                RadioButton2.Checked = True
            Case "au"
                RadioButton3.Checked = True
        End Select

        '絵文字の自動判別
        Select Case optAutoEmoji
            Case "0"
                ' The stored sense is inverted: "0" checks the box and "1" clears it, the same
                ' mapping O.K writes back.
                CheckBox13.Checked = True
            Case "1"
                CheckBox13.Checked = False
        End Select

        '件名が無い時、メールの本文を使用する
        Select Case optSubject
            Case "0"
                SubjectEdit.Checked = False
                ' With the option off, the length box is disabled and greyed, and its text is not
                ' loaded.
                txtSubjectByte.Enabled = False
                txtSubjectByte.BackColor = System.Drawing.SystemColors.Control
            Case "1"
                SubjectEdit.Checked = True
                ' txtSubjectByte is enabled by SubjectEdit_CheckedChanged when the assignment
                ' above changes the check state.
                txtSubjectByte.Text = optSubjectByte
                txtSubjectByte.BackColor = System.Drawing.SystemColors.Window
        End Select

        'vmgファイル出力方法
        Select Case optVmgType
            Case "0"
                CheckBox1.Checked = False
            Case "1"
                CheckBox1.Checked = True
        End Select

        '終了時ごみ箱を空にする
        Select Case optExitTrush
            Case "0"
                CheckBox3.Checked = False
            Case "1"
                CheckBox3.Checked = True
        End Select

        '自動振り分け
        Select Case optAutoFilter
            Case "0"
                CheckBox4.Checked = False
            Case "1"
                CheckBox4.Checked = True
        End Select

        '前回のソートを記憶
        Select Case optSortMemo
            Case "0"
                CheckBox5.Checked = False
            Case "1"
                CheckBox5.Checked = True
        End Select

        '起動時にパスワードを入力する
        optSecurity = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                                "Option", "Security", "")
        ' The registry is read again here rather than trusting optSecurity. Any value but "on"
        ' (empty, or "off" as O.K saves it) means no password.
        If optSecurity <> "on" Then
            optSecurity = "off"
            optSecPass = ""
        Else
            ' The stored password is passed through DecryptString with the same key string that
            ' O.K gives EncryptString.
            optSecPass = GetSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                                "Option", "SecPass", "")
            optSecPass = DecryptString(optSecPass, "vmgViewer")
        End If

        ' optSecurity is now only "on" or "off", so one case always applies; Button4 is usable
        ' only while the option is on.
        Select Case optSecurity
            Case "on"
                CheckBox2.Checked = True
                Button4.Enabled = True
            Case "off"
                CheckBox2.Checked = False
                Button4.Enabled = False
        End Select

        'ツールバーにテキストを表示
        Select Case optToolbarType
            Case "0"
                CheckBox6.Checked = False
            Case "1"
                CheckBox6.Checked = True
        End Select

        '印刷時、ヘッダを印刷する
        Select Case optPrintHead
            Case "0"
                CheckBox7.Checked = False
                ' With headers off, the five header boxes and both select and clear buttons are
                ' disabled, and their checked states are not loaded.
                CheckBox8.Enabled = False
                CheckBox9.Enabled = False
                CheckBox10.Enabled = False
                CheckBox11.Enabled = False
                CheckBox12.Enabled = False
                Button5.Enabled = False
                Button7.Enabled = False
            Case "1"
                ' Each box is set from its own flag; CheckBox7_CheckedChanged enables them when
                ' this assignment changes the check state.
                CheckBox7.Checked = True
                '印刷ヘッダ１
                If optPrintH1 = "1" Then
                    CheckBox8.Checked = True
                Else
                    CheckBox8.Checked = False
                End If
                '印刷ヘッダ２
                If optPrintH2 = "1" Then
                    CheckBox9.Checked = True
                Else
                    CheckBox9.Checked = False
                End If
                '印刷ヘッダ３
                If optPrintH3 = "1" Then
                    CheckBox10.Checked = True
                Else
                    CheckBox10.Checked = False
                End If
                '印刷ヘッダ４
                If optPrintH4 = "1" Then
                    CheckBox11.Checked = True
                Else
                    CheckBox11.Checked = False
                End If
                '印刷ヘッダ５
                If optPrintH5 = "1" Then
                    CheckBox12.Checked = True
                Else
                    CheckBox12.Checked = False
                End If
        End Select

        'フォーム終了時、変更があった時に再起動をうながす為、保存しておく
        saveSubject = optSubject
        saveSubjectByte = optSubjectByte
        ' Cancel copies these six back by index, so the order must match Button2_Click.
        savePrint = New String() {optPrintHead, optPrintH1, optPrintH2, optPrintH3, optPrintH4, optPrintH5}

        'デフォルトの文字表示色
        '### 色ｶｽﾀﾑ用###############################################################
        ComboBox2.SelectedIndex = 0
        ' Each optColor value must convert to an integer from 0 to 255, or CInt or FromArgb
        ' throws; for example 255, 255, 255 gives white.
        TextBox2.ForeColor = System.Drawing.Color.FromArgb(CInt(optColorFr), _
                                                            CInt(optColorFg), _
                                                            CInt(optColorFb))
        TextBox2.BackColor = System.Drawing.Color.FromArgb(CInt(optColorBr), _
                                                            CInt(optColorBg), _
                                                            CInt(optColorBb))

        TextBox2.Text = vbCrLf & "ココをクリックすると色を変更できます"
        ' Loaded colors count as custom until Default is pressed.
        colorFlg = False
        '#########################################################################

    End Sub

    Private Sub frmOption_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' Runs on every close, whether from O.K, Cancel or the window's close box, so the next
        ' open shows the same tab.
        svTabPageNo = TabControl1.SelectedIndex

    End Sub
#End Region

#Region "O.K"
    ''' <summary>
    ''' Validates, then copies every control back into the shared opt variables and the registry
    ''' (general, behaviour, mail path, colors, toolbar, print headers) and closes. The subject
    ''' length check is the only early exit, and it runs before anything is written.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim subjectByte As Integer

        '件名サイズバイト数を設定する時の入力チェック
        If SubjectEdit.Checked = True Then
            ' Val reads the leading number and the Integer assignment rounds it: "12abc" gives 12,
            ' "abc" gives 0 and is rejected, "50.6" gives 51 and is rejected.
            subjectByte = Val(txtSubjectByte.Text)
            If subjectByte < 1 Or subjectByte > 50 Then
                MessageBox.Show("1 ～ 50の間で設定して下さい．．．　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Switches to tab index 1 before txtSubjectByte.Focus so the user is shown the
                ' field that failed.
                TabControl1.SelectedIndex = 1
                txtSubjectByte.Focus()
                Exit Sub
            End If
        End If

        '一旦フォルダパスをフォルダ名のみの文字列に変換する。
        Dim tmpMailPath As String
        ' The same parent-folder cut as at load, taken from MailPath, which this form never
        ' changes, so it equals the folder shown at open.
        tmpMailPath = Strings.Left(MailPath, InStrRev(MailPath, IO.Path.DirectorySeparatorChar) - 1)


        '**** 全般 *******************************
        Select Case ComboBox1.SelectedIndex
            Case 0
                optModel = "SH"
            Case 1
                optModel = "SH3G"
            Case 2
                optModel = "SA"
            Case 3
                optModel = "TO"
        End Select

        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "ModelCode", optModel)

        If RadioButton1.Checked = True Then
            optEmoji = "vodafone"
        ElseIf RadioButton2.Checked = True Then
            optEmoji = "docomo"
        Else
            optEmoji = "au"
        End If

        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "EmojiType", optEmoji)

        ' Inverted as at load: a checked box stores "0".
        If CheckBox13.Checked = True Then
            optAutoEmoji = "0"
        Else
            optAutoEmoji = "1"
        End If

        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "AutoEmoji", optAutoEmoji)

        '**** 動作 *******************************
        '件名が無い時　メールの本文を使用する
        If SubjectEdit.Checked = True Then
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "SubjectEdit", "1")
            optSubject = "1"
            ' subjectByte holds the validated 1 to 50 value here, so its integer text is stored.
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "SubjectByte", CStr(subjectByte))
            optSubjectByte = CStr(subjectByte)
        Else
            ' With the option off, the length resets to "10" and SubjectType to "0", whatever was
            ' typed.
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "SubjectEdit", "0")
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "SubjectType", "0")
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "SubjectByte", "10")
            optSubject = "0"
            optSubjectByte = "10"
        End If

        ' vmgファイル出力時、１メール１ファイルとする
        If CheckBox1.Checked = True Then
            optVmgType = "1"
        Else
            optVmgType = "0"
        End If
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "VmgType", optVmgType)

        '起動時にパスワード入力する
        Dim securityBuf As String

        If CheckBox2.Checked = True Then
            ' optSecPass holds whatever load or frmSecurity left in it, and it is stored encrypted
            ' with the key string that load uses to decrypt.
            securityBuf = EncryptString(optSecPass, "vmgViewer")
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "Security", "on")
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "SecPass", securityBuf)
        Else
            ' Turning the option off also empties the stored password.
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "Security", "off")
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "SecPass", "")
        End If

        'プログラム終了時、ゴミ箱を空にする
        If CheckBox3.Checked = True Then
            optExitTrush = "1"
        Else
            optExitTrush = "0"
        End If
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "ExitTrush", optExitTrush)

        '自動振り分け
        If CheckBox4.Checked = True Then
            optAutoFilter = "1"
        Else
            optAutoFilter = "0"
        End If
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "AutoFilter", optAutoFilter)

        '前回のソート順を記憶
        If CheckBox5.Checked = True Then
            optSortMemo = "1"
        Else
            optSortMemo = "0"
        End If
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
            "Option", "SortMemo", optSortMemo)

        '以下は例によって、再起動する場合のチェック
        If tmpMailPath <> savePath Then
            MessageBox.Show("メールの保存先が変更されました。" & vbCr & _
                   "vmgViewerの再起動により適用されます。　　", "インフォメーション", MessageBoxButtons.OK, MessageBoxIcon.Information)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "MailPath", savePath)
        End If

        '件名が無い時、メールの本文を使用する
        If saveSubject <> optSubject Or saveSubjectByte <> optSubjectByte Then
            optReturn = True
        End If

        '文字&背景色の変更チェック
        If TextBox2.ForeColor.ToArgb <> frm1.TreeView1.ForeColor.ToArgb _
            Or TextBox2.BackColor.ToArgb <> frm1.TreeView1.BackColor.ToArgb Then
            optReturn2 = True
        End If

        ' The R, G and B bytes are copied even when colorFlg is set, so the shared values hold the
        ' default system colors' components while the registry keys are blanked.
        optColorFr = TextBox2.ForeColor.R
        optColorFg = TextBox2.ForeColor.G
        optColorFb = TextBox2.ForeColor.B

        optColorBr = TextBox2.BackColor.R
        optColorBg = TextBox2.BackColor.G
        optColorBb = TextBox2.BackColor.B

        'デフォルト表示なら、ﾚｼﾞｽﾄﾘ開放
        If colorFlg = True Then
            ' Empty strings stand for the default colors in the registry.
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorFr", "")
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorFg", "")
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorFb", "")
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorBr", "")
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorBg", "")
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorBb", "")

        Else
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorFr", optColorFr)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorFg", optColorFg)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorFb", optColorFb)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorBr", optColorBr)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorBg", optColorBg)
            SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "Option", "ColorBb", optColorBb)
        End If


        'ツールバーにテキストを表示
        If CheckBox6.Checked = True Then
            optToolbarType = "1"
        Else
            optToolbarType = "0"
        End If
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "ToolbarType", optToolbarType)

        'ヘッダを印刷する
        If CheckBox7.Checked = True Then
            ' Whether each header field prints is taken from its box only while headers are on.
            optPrintHead = "1"
            '送信日時をチェックONの場合
            If CheckBox8.Checked = True Then
                optPrintH1 = "1"
            Else
                optPrintH1 = "0"
            End If
            '差出人をチェックONの場合
            If CheckBox9.Checked = True Then
                optPrintH2 = "1"
            Else
                optPrintH2 = "0"
            End If
            '宛先をチェックONの場合
            If CheckBox10.Checked = True Then
                optPrintH3 = "1"
            Else
                optPrintH3 = "0"
            End If
            '件名をチェックONの場合
            If CheckBox11.Checked = True Then
                optPrintH4 = "1"
            Else
                optPrintH4 = "0"
            End If
            '添付をチェックONの場合
            If CheckBox12.Checked = True Then
                optPrintH5 = "1"
            Else
                optPrintH5 = "0"
            End If
        Else
            ' With headers off, all five flags are forced to "0", whatever the boxes show.
            optPrintHead = "0"
            optPrintH1 = "0"
            optPrintH2 = "0"
            optPrintH3 = "0"
            optPrintH4 = "0"
            optPrintH5 = "0"
        End If

        ' Headers on with no field ticked is stored as headers off: CheckBox7 checked with
        ' CheckBox8-12 clear saves PrintHead "0".
        If optPrintH1 = "0" And optPrintH2 = "0" And _
           optPrintH3 = "0" And optPrintH4 = "0" And optPrintH5 = "0" Then
            optPrintHead = "0"
        End If

        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "PrintHead", optPrintHead)
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "PrintH1", optPrintH1)
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "PrintH2", optPrintH2)
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "PrintH3", optPrintH3)
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "PrintH4", optPrintH4)
        SaveSetting(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                    "Option", "PrintH5", optPrintH5)

        ' Close raises Closed, which records the current tab.
        Close()

    End Sub
#End Region

#Region "キャンセル"
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Closes without writing the registry. optPrintHead and optPrintH1-5, changed by the click
        ' handlers for the preview, get their values from open back; customColorTbl keeps its new
        ' values.
        optPrintHead = savePrint(0) : optPrintH1 = savePrint(1) : optPrintH2 = savePrint(2)
        optPrintH3 = savePrint(3) : optPrintH4 = savePrint(4) : optPrintH5 = savePrint(5)
        Close()
    End Sub
#End Region

#Region "変更"
    ''' <summary>
    ''' Lets the user choose the mail folder through frm1's shared FolderBrowserDialog, starting at
    ''' the parent of MailPath; nothing is stored until O.K.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        frm1.FolderBrowserDialog1.Description = "vmgViewerのメールを保存するフォルダを選択して下さい。"
        frm1.FolderBrowserDialog1.SelectedPath = Strings.Left(MailPath, InStrRev(MailPath, IO.Path.DirectorySeparatorChar) - 1)
        frm1.FolderBrowserDialog1.ShowNewFolderButton = False

        ' Only Cancel abandons the choice; any other result takes SelectedPath.
        If frm1.FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        savePath = frm1.FolderBrowserDialog1.SelectedPath
        TextBox1.Text = frm1.FolderBrowserDialog1.SelectedPath

        '一旦フォルダパスをフォルダ名のみの文字列に変換する。
        Dim PTHDATA As String
        ' The same 260-character buffer and 40-character shortening as at load, applied to the new
        ' folder.
        PTHDATA = New String(vbNullChar, 260)

        PathCompactPathEx(PTHDATA, TextBox1.Text, 40, 0)
        TextBox1.Text = PTHDATA

    End Sub
#End Region

#Region "変更(パスワード)"
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' frmSecurity is shown modally and disposed right after, because a form shown with
        ' ShowDialog is not disposed when it closes; nothing is read back here.
        Dim scr As New frmSecurity

        scr.ShowDialog(Me)
        scr.Dispose()

    End Sub
#End Region

#Region "選択(すべて)"
    ''' <summary>
    ''' Setting Checked from code does not raise Click, so the flags the per-box Click handlers
    ''' would set are assigned here directly.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        CheckBox8.Checked = True
        CheckBox9.Checked = True
        CheckBox10.Checked = True
        CheckBox11.Checked = True
        CheckBox12.Checked = True

        optPrintH1 = "1"
        optPrintH2 = "1"
        optPrintH3 = "1"
        optPrintH4 = "1"
        optPrintH5 = "1"

    End Sub
#End Region

#Region "デフォルト"
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Shows the system default colors and marks them with colorFlg, so O.K blanks the color
        ' keys.
        TextBox2.ForeColor = System.Drawing.SystemColors.WindowText
        TextBox2.BackColor = System.Drawing.SystemColors.Window

        colorFlg = True

    End Sub
#End Region

#Region "解除(すべて)"
    ''' <summary>
    ''' Mirror of Button5, clearing all five boxes and their flags.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        CheckBox8.Checked = False
        CheckBox9.Checked = False
        CheckBox10.Checked = False
        CheckBox11.Checked = False
        CheckBox12.Checked = False

        optPrintH1 = "0"
        optPrintH2 = "0"
        optPrintH3 = "0"
        optPrintH4 = "0"
        optPrintH5 = "0"

    End Sub
#End Region

#Region "プレビュー"
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        ' printSub runs while the shared print header flags hold the unsaved choices made on this
        ' form.
        printSub("preview")

    End Sub
#End Region

#Region "件名が無い時、メールの本文を使用する-チェック"
    ''' <summary>
    ''' Also runs when Load sets SubjectEdit.Checked and the value actually changes.
    ''' </summary>
    Private Sub SubjectEdit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubjectEdit.CheckedChanged
        If SubjectEdit.Checked = True Then
            txtSubjectByte.Enabled = True
            txtSubjectByte.BackColor = System.Drawing.SystemColors.Window
        Else
            txtSubjectByte.Enabled = False
            txtSubjectByte.BackColor = System.Drawing.SystemColors.Control
        End If
    End Sub
#End Region

#Region "簡易セキュリティ"
    ''' <summary>
    ''' Click fires after the check state has toggled. When newly checked, frmSecurity must leave
    ''' optSecurity "on" for the box to stay checked; otherwise the box is cleared, which does not
    ''' raise Click again.
    ''' </summary>
    Private Sub CheckBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.Click
        If CheckBox2.Checked Then
            Dim scr As New frmSecurity
            scr.ShowDialog(Me)
            scr.Dispose()
            If optSecurity = "on" Then
                Button4.Enabled = True
            Else
                CheckBox2.Checked = False
            End If
        Else
            Button4.Enabled = False
        End If
    End Sub
#End Region

#Region "印刷(ヘッダを印刷する-チェック)"
    ''' <summary>
    ''' Only enables or disables the header controls. The flags are handled in CheckBox7_Click,
    ''' which runs on user clicks, while this handler also runs for Load's changes.
    ''' </summary>
    Private Sub CheckBox7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckedChanged
        If CheckBox7.Checked = True Then
            CheckBox8.Enabled = True
            CheckBox9.Enabled = True
            CheckBox10.Enabled = True
            CheckBox11.Enabled = True
            CheckBox12.Enabled = True
            Button5.Enabled = True
            Button7.Enabled = True
        Else
            CheckBox8.Enabled = False
            CheckBox9.Enabled = False
            CheckBox10.Enabled = False
            CheckBox11.Enabled = False
            CheckBox12.Enabled = False
            Button5.Enabled = False
            Button7.Enabled = False
        End If

    End Sub
#End Region

#Region "印刷(ヘッダを印刷する-クリック)"
    Private Sub CheckBox7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox7.Click

        ' On ticking, optPrintH1-5 are re-read from their boxes by calling their Click handlers
        ' directly. Unticking only clears optPrintHead and leaves the five field flags as they
        ' are.
        If CheckBox7.Checked = True Then
            optPrintHead = "1"
            CheckBox8_Click(sender, e)
            CheckBox9_Click(sender, e)
            CheckBox10_Click(sender, e)
            CheckBox11_Click(sender, e)
            CheckBox12_Click(sender, e)
        Else
            optPrintHead = "0"
        End If

    End Sub
#End Region

#Region "印刷(送信日時をクリック)"
    ''' <summary>
    ''' Each header box's Click handler mirrors its own Checked state into one flag, from CheckBox8
    ''' for optPrintH1 to CheckBox12 for optPrintH5.
    ''' </summary>
    Private Sub CheckBox8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox8.Click
        If CheckBox8.Checked = True Then
            optPrintH1 = "1"
        Else
            optPrintH1 = "0"
        End If

    End Sub
#End Region

#Region "印刷(差出人をクリック)"
    Private Sub CheckBox9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox9.Click
        If CheckBox9.Checked = True Then
            optPrintH2 = "1"
        Else
            optPrintH2 = "0"
        End If
    End Sub
#End Region

#Region "印刷(宛先をクリック)"
    Private Sub CheckBox10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox10.Click
        If CheckBox10.Checked = True Then
            optPrintH3 = "1"
        Else
            optPrintH3 = "0"
        End If
    End Sub
#End Region

#Region "印刷(件名をクリック)"
    Private Sub CheckBox11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox11.Click
        If CheckBox11.Checked = True Then
            optPrintH4 = "1"
        Else
            optPrintH4 = "0"
        End If

    End Sub
#End Region

#Region "印刷(添付ファイルをクリック)"
    ''' <summary>
    ''' Last of the five header handlers: the attachment box drives optPrintH5.
    ''' </summary>
    Private Sub CheckBox12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox12.Click
        If CheckBox12.Checked = True Then
            optPrintH5 = "1"
        Else
            optPrintH5 = "0"
        End If
    End Sub
#End Region

#Region "色指定"
    Private Sub TextBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Click
        ' ComboBox2 selects whether the chosen color goes to the text or the background of
        ' TextBox2.
        Dim cd As System.Windows.Forms.ColorDialog = New ColorDialog
        Dim i As Integer

        If ComboBox2.SelectedIndex = 0 Then
            cd.Color = TextBox2.ForeColor
        Else
            cd.Color = TextBox2.BackColor
        End If

        cd.AllowFullOpen = True
        cd.SolidColorOnly = False
        'ユーザー定義色
        cd.CustomColors = New Integer() {customColorTbl(0), customColorTbl(1), _
                                         customColorTbl(2), customColorTbl(3), _
                                         customColorTbl(4), customColorTbl(5), _
                                         customColorTbl(6), customColorTbl(7), _
                                         customColorTbl(8), customColorTbl(9), _
                                         customColorTbl(10), customColorTbl(11), _
                                         customColorTbl(12), customColorTbl(13), _
                                         customColorTbl(14), customColorTbl(15)}

        ' customColorTbl needs at least 16 entries. The dialog's custom colors start from it and
        ' are copied back only on OK, so they carry over to the next dialog even if this form is
        ' cancelled.
        If cd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If ComboBox2.SelectedIndex = 0 Then
                TextBox2.ForeColor = cd.Color
            Else
                TextBox2.BackColor = cd.Color
            End If

            ' Picking a color after Default makes the colors count as custom again, so O.K stores
            ' their RGB values.
            colorFlg = False
            'ユーザー定義色を保持
            For i = 0 To 15
                customColorTbl(i) = cd.CustomColors(i)
            Next
        End If

    End Sub
#End Region

End Class
