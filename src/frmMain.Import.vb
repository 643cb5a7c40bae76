Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	Private Sub menuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuOpen.Click
        ' tmpLine counts .vmg lines read and is never reset between files, so the .vmg progress
        ' bar shows the position across all selected files rather than within one file.
        Dim tmpLine As Long
        ' kazu holds the total line count of every selected file of both kinds; it is filled
        ' before the import loop and is the denominator for .vmg progress.
        Dim kazu As Long
        ' progvalue remembers the last percentage drawn, so the label and bar are refreshed only
        ' when the integer percentage changes.
        Dim progvalue As Long
        Dim i As Integer
        Dim resp As Integer
        Dim target As String
        Dim kana As String
        Dim mailDate As Date
        Dim flgSMS As Boolean
        Dim ItemCount As Long
        Dim tmpPath As String
        Dim msg As String
        Dim targetStream As StreamReader

        On Error GoTo ErrHander
        ' The default button is No, so pressing Enter leads to picking individual files; Yes
        ' imports every .vmg and .eml found in a folder.
        resp = MessageBox.Show("フォルダを指定して、その中の全てのvmg,emlファイルを取り込みますか？　　" & vbNewLine & _
                "（『いいえ』を選択した場合、大量のファイルは取り込めない場合があります。）　　", "質問", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

        ' Only Yes and No can come back from this dialog, so target is "folder" or "file" here;
        ' the same variable is later reused to hold output paths.
        Select Case resp
            Case System.Windows.Forms.DialogResult.Yes
                target = "folder"
            Case System.Windows.Forms.DialogResult.No
                target = "file"
        End Select

        Dim motoFiles As ArrayList
        Dim motoFileName As String


        motoFiles = New ArrayList
        motoFiles.Clear()

        If target = "folder" Then
            FolderBrowserDialog1.Description = "フォルダを選択して下さい。"
            FolderBrowserDialog1.ShowNewFolderButton = False
            ' Cancelling either dialog returns before the progress window exists, so nothing is
            ' read or written.
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        Else

            With OpenFileDialog1
                .Title = "ファイルを開く"
                .Filter = "vMessage (*.vmg)|*.vmg|Internet E-Mail Message (*.eml)|*.eml"
                .Multiselect = True
                If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
            End With
        End If


        Me.Refresh()
        Dim folder As String

        ' All messages of one run land in a single folder: the send box when motoFolderType is
        ' "send", otherwise the receive box, both directly under MailPath.
        If motoFolderType = "send" Then
            folder = IO.Path.Combine(MailPath, "!!!送信箱")
        Else
            folder = IO.Path.Combine(MailPath, "!!!受信箱")
        End If

        ' With optRegist "OFF" the user is only warned here; the actual cap is applied per message
        ' further down against ItemCount.
        If optRegist = "OFF" Then
            MessageBox.Show("試用版のため読み込みは最初の50件のみとなります。　　", "通知", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' カーソルを砂時計にする
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim frmRun1 As frmRun

        frmRun1 = New frmRun
        frmRun1.Show()
        frmRun1.Refresh()
        frmRun1.Label1.Text = "読み込むファイルを特定しています．．．" & vbNewLine & vbNewLine & "しばらくお待ち下さいm(_ _)m"
        frmRun1.Label1.Refresh()
        'フォルダの場合は取り込むファイルを特定する
        If target = "folder" Then
            ' The folder search runs twice, so all .vmg paths come before all .eml paths in
            ' motoFiles and are imported in that order.
            GetAllFiles(FolderBrowserDialog1.SelectedPath, "*.vmg", motoFiles)
            GetAllFiles(FolderBrowserDialog1.SelectedPath, "*.eml", motoFiles)
        Else
            For i = 0 To OpenFileDialog1.FileNames.Length - 1
                ' i / Length is a floating-point division, so for 4 files the bar shows 0, 25, 50
                ' and 75 before being set to 100 after the loop.
                frmRun1.ProgressBar1.Value = Int(i / OpenFileDialog1.FileNames.Length * 100)
                frmRun1.Label2.Text = frmRun1.ProgressBar1.Value
                frmRun1.ProgressBar1.Refresh()
                frmRun1.Label2.Refresh()
                frmRun1.Refresh()

                motoFiles.Add(OpenFileDialog1.FileNames(i))

            Next
            frmRun1.ProgressBar1.Value = 100
            frmRun1.Label2.Text = frmRun1.ProgressBar1.Value
            frmRun1.ProgressBar1.Refresh()
            frmRun1.Label2.Refresh()
            frmRun1.Refresh()
        End If


        ' An empty selection, or a folder holding neither file type, closes the progress window
        ' and returns without touching the mailbox.
        If motoFiles.Count = 0 Then
            frmRun1.Close()
            Exit Sub
        End If

        kazu = 0
        ' First pass: every file is read line by line only to count lines into kazu, so each .vmg
        ' is opened twice and each .eml three times in all.
        For i = 0 To motoFiles.Count - 1
            motoFileName = motoFiles.Item(i)
            Dim targetStreamR As StreamReader
            ' Code page 932 is Shift_JIS; the same encoding is used for every read and write in
            ' this import, so stored .eml files keep Shift_JIS bytes.
            targetStreamR = New StreamReader(motoFileName, System.Text.Encoding.GetEncoding(932))


            While targetStreamR.Peek() > -1
                targetStreamR.ReadLine()
                kazu = kazu + 1
            End While
            targetStreamR.Close()
        Next


        Dim mailFiles As New ArrayList
        mailFiles.Clear()
        ' ItemCount starts at the number of .eml files GetAllFiles collects from MailPath, so the
        ' 50-item cap counts mail already stored as well as newly imported mail.
        GetAllFiles(MailPath, "*.eml", mailFiles)

        ItemCount = mailFiles.Count


        frmRun1.ProgressBar1.Value = 0
        frmRun1.Label1.Text = "メールデータをインポートしています．．．" & vbNewLine & vbNewLine & "しばらくお待ち下さいm(_ _)m"
        frmRun1.Label1.Refresh()
        ' Second pass: each file is converted according to its extension; anything whose extension
        ' is not .eml (compared in lower case) is handled as a vMessage file.
        For i = 0 To motoFiles.Count - 1
            Dim deliverdate As String
            Dim HeadLine() As String
            Dim tmpHead As Object
            Dim tmpSplit() As String
            Dim deliveraddress As String
            Dim digestFlg As Boolean
            Dim line1 As Object
            Dim line2 As Object
            Dim newImportFileName As String
            Dim newImportFileName2 As String
            Dim trans As Boolean
            Dim To_IsAlready As Boolean
            Dim oldMessageID As String
            Dim bobjRes As Object
            Dim OtherTitile As Boolean
            Dim multiTitle As Boolean
            Dim MessageIDFlg As Boolean

            motoFileName = motoFiles.Item(i)
            If Path.GetExtension(motoFileName).ToLower = ".eml" Then
                ' .eml progress is by file index: the 3rd of 8 files shows Int(3 / 8 * 100) = 37.
                frmRun1.ProgressBar1.Value = Int((i + 1) / motoFiles.Count * 100)
                frmRun1.Label2.Text = frmRun1.ProgressBar1.Value
                frmRun1.ProgressBar1.Refresh()
                frmRun1.Label2.Refresh()
                frmRun1.Refresh()

                'ヘッダ行を抽出して処理
                '★間のメール送信日時（送信日時ではなくメールの送信者が指定した日付）
                bobjRes = bobj.ReadMail(motoFileName, "message-id:from:date:received:nobody:nofile:", AttachFolderPath)
                ' The code reads index 1 as the From value, 2 as Date and 3 as Received, matching
                ' the order of fields in the request string; a result that is not an array skips
                ' the file through NextItem.
                If IsArray(bobjRes) = False Then
                    MessageBox.Show(motoFileName & "の読み込み中にエラーが発生しました。　　" & vbNewLine & "読み飛ばして処理を継続します。", "警告", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GoTo NextItem
                End If
                ' When element 2 equals "date:", the code takes the date from Received instead. It
                ' uses the text after the first ";", so a Received value without ";" raises an
                ' error that ends the whole import through ErrHander. If neither header applies,
                ' mailDate stays empty and formats as "00010101000000".
                mailDate = Nothing
                If bobjRes(2) = "date:" Then
                    ' Replace with Count 10 strips up to ten "Received: " prefixes; a result equal
                    ' to the bare field key means ReadMail returned no Received value.
                    tmpHead = Replace(bobjRes(3), "Received: ", "", , 10)
                    If tmpHead <> "received:" And tmpHead <> "Received:" Then
                        ' For "Received: from x by y; Tue, 2 Mar 2010 10:00:00 +0900", HeadLine(1)
                        ' is " Tue, 2 Mar 2010 10:00:00 +0900", which is handed to PicUpDate.
                        HeadLine = Split(tmpHead, ";")
                        mailDate = PicUpDate(HeadLine(1))
                    End If
                ElseIf IsDate(Replace(bobjRes(2), "Date: ", "", , 6)) Then
                    ' With Option Strict Off the string converts implicitly to Date.
                    mailDate = Replace(bobjRes(2), "Date: ", "", , 6)
                Else
                    ' A Date that cannot be parsed skips the file with the same warning.
                    MessageBox.Show(motoFileName & "の読み込み中にエラーが発生しました。　　" & vbNewLine & "読み飛ばして処理を継続します。", "警告", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GoTo NextItem
                End If

                ' The stamp is 14 digits, e.g. 2 Mar 2010 10:00:00 becomes "20100302100000"; it
                ' starts both the new file name and the new Message-Id.
                deliverdate = Format(mailDate, "yyyyMMddHHmmss")
                deliveraddress = PicUpAddress(bobjRes(1))

                If InStr(deliveraddress, "@") = 0 Then
                    newImportFileName = deliverdate & "." & deliveraddress & "@mail.example"
                Else
                    newImportFileName = deliverdate & "." & deliveraddress
                End If

                'メールIDから無効文字を排除
                newImportFileName = Replace(newImportFileName, "\", "")
                ' These nine characters are the ones Windows forbids in file names; because the
                ' same string is used as file name and as Message-Id, they are removed from the id
                ' as well.
                newImportFileName = Replace(newImportFileName, "/", "")
                newImportFileName = Replace(newImportFileName, ":", "")
                newImportFileName = Replace(newImportFileName, "*", "")
                newImportFileName = Replace(newImportFileName, "?", "")
                newImportFileName = Replace(newImportFileName, Chr(34), "")
                newImportFileName = Replace(newImportFileName, "<", "")
                newImportFileName = Replace(newImportFileName, ">", "")
                newImportFileName = Replace(newImportFileName, "|", "")


                Dim dataout As String

                Dim targetStreamR As StreamReader
                ' Header pass: reads lines up to the first empty line, remembering the last
                ' Message-ID line and whether an X-vmgViewer-Status header exists. Header names
                ' are compared case-insensitively, but only when followed by ": " with a space.
                targetStreamR = New StreamReader(motoFileName, System.Text.Encoding.GetEncoding(932))
                Dim targetLine2 As String


                dataout = ""
                MessageIDFlg = False
                Dim XstatusFlg As Boolean = False

                While targetStreamR.Peek() > -1
                    targetLine2 = targetStreamR.ReadLine
                    tmpSplit = Split(targetLine2, ": ")
                    tmpHead = tmpSplit(0)
                    ' An empty line splits into a single "" element, which marks the end of the
                    ' header block, so body lines are never examined.
                    If tmpHead.ToLower = "" Then
                        Exit While
                    End If
                    If tmpHead.ToLower = "message-id" Then
                        'メールヘッダーの元のMessageIDを記憶
                        oldMessageID = targetLine2
                        MessageIDFlg = True
                    End If
                    If tmpHead.ToLower = "x-vmgviewer-status" Then
                        XstatusFlg = True
                    End If
                End While
                targetStreamR.Close()



                ' The file is reopened and read whole; every line identical to the remembered
                ' Message-ID line, ended by CRLF or a bare CR, is removed before the new id is
                ' prepended.
                targetStreamR = New StreamReader(motoFileName, System.Text.Encoding.GetEncoding(932))
                dataout = targetStreamR.ReadToEnd()
                If MessageIDFlg Then
                    dataout = Replace(dataout, oldMessageID & vbNewLine, "")
                    dataout = Replace(dataout, oldMessageID & vbCr, "")
                End If

                ' The new Message-Id always goes first; X-vmgViewer-Status: 0 is added only when
                ' the message has no status header, so an existing status is kept.
                If XstatusFlg Then
                    dataout = "Message-Id: " & newImportFileName & vbNewLine & dataout
                Else
                    dataout = "Message-Id: " & newImportFileName & vbNewLine & "X-vmgViewer-Status: 0" & vbNewLine & dataout
                End If

                targetStreamR.Close()
                ' Writes happen when optRegist is "ON", or when it is "OFF" and fewer than 50 .eml
                ' files are counted; with 45 stored mails only five more are written. Any other
                ' optRegist value writes nothing while the loop still runs.
                If optRegist = "ON" Or (optRegist = "OFF" And ItemCount < 50) Then
                    target = newImportFileName & ".eml"
                    target = IO.Path.Combine(folder, target)

                    Dim targetStreamW As StreamWriter
                    ' Append is False, so an existing file with the same generated name in the
                    ' target folder is replaced; .eml imports do not go through the subject
                    ' comparison the .vmg path uses.
                    targetStreamW = New StreamWriter(target, False, System.Text.Encoding.GetEncoding(932))
                    targetStreamW.Write(dataout)
                    targetStreamW.Close()
                    ItemCount = ItemCount + 1
                End If
            Else

                ' vMessage path: a file may hold many BEGIN:VMSG ... END:VMSG blocks; each block's
                ' lines are collected in dataout, rewritten into mail header form, and stored as
                ' its own .eml.
                targetStream = New StreamReader(motoFileName, System.Text.Encoding.GetEncoding(932))
                Dim targetLine As String

                '最初のBEGIN:VMSGまで空打ち
                Do While targetStream.Peek() > -1 AndAlso targetStream.ReadLine <> "BEGIN:VMSG"
                    tmpLine = tmpLine + 1
                Loop

                Dim dataout As String
                dataout = ""

                ' temp.tmp under MailPath is a scratch file reused for every message, so
                ' bobj.ReadMail, which takes a path, can parse the built text; it is deleted once
                ' after all files.
                tmpPath = IO.Path.Combine(MailPath, "temp.tmp")

                ' VCardCounter numbers the BEGIN:VCARD blocks of the current message: the first
                ' vCard's TEL or EMAIL becomes From, the second's becomes To, later ones are
                ' ignored.
                Dim VCardCounter As Integer
                VCardCounter = 0


                Dim TmpFrom As String = ""
                Dim TmpTo As String = ""


                ' SMSEnc becomes "iso" or "sjis" and SMSType "b64" or "qp" once the matching
                ' parameter lines are seen; an unset value falls back to SHIFT_JIS and
                ' QUOTED-PRINTABLE when the headers are built.
                Dim SMSEnc As String = ""
                Dim SMSType As String = ""

                flgSMS = False
                MessageIDFlg = False
                Dim XstatusFlg As Boolean
                XstatusFlg = False
                digestFlg = False
                To_IsAlready = False
                OtherTitile = False
                multiTitle = False

                Dim backupLineTmp As String

                Do While targetStream.Peek() > -1
                    targetLine = targetStream.ReadLine()
                    tmpLine = tmpLine + 1

                    ' The bar shows the share of all counted lines read so far by .vmg files; e.g.
                    ' 1200 of 4800 lines gives 25.
                    frmRun1.ProgressBar1.Value = Int(tmpLine / kazu * 100)

                    If progvalue <> frmRun1.ProgressBar1.Value Then
                        frmRun1.Label2.Text = frmRun1.ProgressBar1.Value
                        frmRun1.ProgressBar1.Refresh()
                        frmRun1.Label2.Refresh()
                        progvalue = frmRun1.ProgressBar1.Value
                    End If

                    ' END:VBODY closes the collected text of one message; everything appended
                    ' since BEGIN:VMSG is now finished into a mail and stored.
                    If targetLine = "END:VBODY" Then
                        ' For the SA, TO and SH3G models only SMS messages get headers added and
                        ' non-SMS messages are stored as collected; for any other model From and
                        ' To are added to every message, but only when the vCards supplied a
                        ' value.
                        If optModel = "SA" Or optModel = "TO" Or optModel = "SH3G" Then
                            If flgSMS = True Then
                                ' Content-Type and Content-Transfer-Encoding are prepended ahead
                                ' of the collected lines; ISO-2022-JP is used only when a
                                ' charset=iso-2022-jp line was seen.
                                If SMSEnc = "iso" Then
                                    If SMSType = "b64" Then
                                        dataout = "Content-Type: text/plain; charset=ISO-2022-JP" & vbNewLine & _
                                        "Content-Transfer-Encoding: BASE64" & vbNewLine & dataout
                                    Else
                                        dataout = "Content-Type: text/plain; charset=ISO-2022-JP" & vbNewLine & _
                                        "Content-Transfer-Encoding: QUOTED-PRINTABLE" & vbNewLine & dataout

                                    End If
                                Else
                                    If SMSType = "b64" Then
                                        dataout = "Content-Type: text/plain; charset=SHIFT_JIS" & vbNewLine & _
                                        "Content-Transfer-Encoding: BASE64" & vbNewLine & dataout
                                    Else
                                        dataout = "Content-Type: text/plain; charset=SHIFT_JIS" & vbNewLine & _
                                        "Content-Transfer-Encoding: QUOTED-PRINTABLE" & vbNewLine & dataout
                                    End If
                                End If

                                ' InStr looks for the header at the start of a line, so "reply-to:"
                                ' or a "to:" inside a line does not count as present. From is
                                ' prepended last and therefore ends up first.
                                If InStr(vbNewLine & dataout.ToLower, vbNewLine & "to:") = 0 Then
                                    dataout = TmpTo & dataout
                                End If

                                If InStr(vbNewLine & dataout.ToLower, vbNewLine & "from:") = 0 Then
                                    dataout = TmpFrom & dataout
                                End If
                            End If
                        Else
                            If InStr(vbNewLine & dataout.ToLower, vbNewLine & "to:") = 0 AndAlso TmpTo <> "" Then
                                dataout = TmpTo & dataout
                            End If

                            If InStr(vbNewLine & dataout.ToLower, vbNewLine & "from:") = 0 AndAlso TmpFrom <> "" Then
                                dataout = TmpFrom & dataout
                            End If

                        End If

                        Dim targetStreamW As StreamWriter
                        ' The built text replaces temp.tmp each time, so the file always holds
                        ' only the current message.
                        targetStreamW = New StreamWriter(tmpPath, False, System.Text.Encoding.GetEncoding(932))
                        targetStreamW.Write(dataout)
                        targetStreamW.Close()

                        ' The remaining lines up to END:VMSG are skipped, and the skipped lines
                        ' are still counted in tmpLine so progress stays in step with kazu.
                        Do While targetStream.Peek() > -1 AndAlso targetStream.ReadLine <> "END:VMSG"
                            tmpLine = tmpLine + 1
                        Loop

                        '宛先メールID,到着日時を取得するためbobjコンポーネントを使用して一旦TmpPathに出力
                        bobjRes = bobj.ReadMail(tmpPath, "X-JPG-FOLDERNO:from:date:received:nobody:nofile:", AttachFolderPath)

                        ' A message whose result is not an array is skipped with the .eml path's
                        ' warning.
                        If IsArray(bobjRes) Then
                            'ヘッダ行を抽出して処理
                            '★間のメール送信日時（送信日時ではなくメールの送信者が指定した日付）
                            mailDate = Nothing
                            ' The date choice mirrors the .eml path; ReadMail was asked for
                            ' X-JPG-FOLDERNO first, so index 0 holds that field instead of a
                            ' Message-Id.
                            If bobjRes(2) = "date:" Then
                                tmpHead = Replace(bobjRes(3), "Received: ", "", , 10)
                                If tmpHead <> "received:" And tmpHead <> "Received:" Then
                                    HeadLine = Split(tmpHead, ";")
                                    mailDate = PicUpDate(HeadLine(1))
                                End If
                            ElseIf IsDate(Replace(bobjRes(2), "Date: ", "", , 6)) Then
                                mailDate = Replace(bobjRes(2), "Date: ", "", , 6)
                            Else
                                ' A Date that cannot be parsed skips this message, as the .eml path
                                ' skips its file.
                                MessageBox.Show(motoFileName & "の読み込み中にエラーが発生しました。　　" & vbNewLine & "読み飛ばして処理を継続します。", "警告", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ' Continue Do resumes the outer line loop, whose next line follows
                                ' END:VMSG, so only this message is dropped and the rest of the
                                ' file is still read.
                                Continue Do
                            End If

                            deliverdate = Format(mailDate, "yyyyMMddHHmmss")
                            deliveraddress = PicUpAddress(bobjRes(1))

                            If InStr(deliveraddress, "@") = 0 Then
                                newImportFileName = deliverdate & "." & deliveraddress & "@mail.example"
                            Else
                                newImportFileName = deliverdate & "." & deliveraddress
                            End If

                            'メールIDから無効文字を排除
                            newImportFileName = Replace(newImportFileName, "\", "")
                            newImportFileName = Replace(newImportFileName, "/", "")
                            newImportFileName = Replace(newImportFileName, ":", "")
                            newImportFileName = Replace(newImportFileName, "*", "")
                            newImportFileName = Replace(newImportFileName, "?", "")
                            newImportFileName = Replace(newImportFileName, Chr(34), "")
                            newImportFileName = Replace(newImportFileName, "<", "")
                            newImportFileName = Replace(newImportFileName, ">", "")
                            newImportFileName = Replace(newImportFileName, "|", "")

                            ''INBOXに同様のメールIDが存在しないかチェック
                            target = IO.Path.Combine(folder, newImportFileName)
                            target = target & ".eml"

                            ' newImportFileName2 starts as the plain id and gets a "_N" suffix
                            ' only when a file with a different subject already holds the name.
                            newImportFileName2 = newImportFileName

                            'INBOXに同一メールIDのファイル存在時は、ファイル名の末尾に数字を付与したメールIDとする
                            Dim renameNo As Integer
                            ' Candidate names are name.eml, then name_1.eml up to name_10.eml. A
                            ' step exits when the candidate is free or holds the same Subject as
                            ' temp.tmp; if the first ten candidates all hold other subjects,
                            ' target ends as name_10.eml without that one being checked.
                            For renameNo = 1 To 10
                                If Not File.Exists(target) Then
                                    Exit For
                                End If

                                'ファイル存在時は、付与IDのメールデータと同一かを判定する
                                bobjRes = bobj.ReadMail(target, "subject:nobody:nofile:", AttachFolderPath)
                                line1 = bobjRes(0)

                                bobjRes = bobj.ReadMail(tmpPath, "subject:nobody:nofile:", AttachFolderPath)
                                line2 = bobjRes(0)

                                ' Equal subjects count as the same mail: the loop stops with
                                ' target pointing at the existing file, and the later File.Exists
                                ' test then skips writing it.
                                If line1 = line2 Then
                                    Exit For
                                End If
                                newImportFileName2 = newImportFileName & "_" & CStr(renameNo)
                                target = IO.Path.Combine(folder, newImportFileName2)
                                target = target & ".eml"


                            Next


                            ' Whatever MessageIDFlg holds, the original Message-Id line was never
                            ' copied into dataout, so the new id is the only one;
                            ' X-vmgViewer-Status: 0 is added only when the message carried no
                            ' status line.
                            If MessageIDFlg = False Then
                                If XstatusFlg = False Then
                                    dataout = "Message-Id: " & newImportFileName2 & vbNewLine & "X-vmgViewer-Status: 0" & vbNewLine & dataout
                                Else
                                    dataout = "Message-Id: " & newImportFileName2 & vbNewLine & dataout
                                End If
                            Else
                                If XstatusFlg = False Then
                                    dataout = "Message-Id: " & newImportFileName2 & vbNewLine & "X-vmgViewer-Status: 0" & vbNewLine & dataout
                                Else
                                    dataout = "Message-Id: " & newImportFileName2 & vbNewLine & dataout
                                End If
                            End If

                            ' ItemCount rises whenever the cap allows a write, even when the
                            ' target already exists and nothing is written, so skipped duplicates
                            ' still use up the 50-item allowance.
                            If optRegist = "ON" Or (optRegist = "OFF" And ItemCount < 50) Then
                                If Not File.Exists(target) Then
                                    Dim targetStreamW2 As StreamWriter
                                    targetStreamW2 = New StreamWriter(target, False, System.Text.Encoding.GetEncoding(932))
                                    targetStreamW2.Write(dataout)
                                    targetStreamW2.Close()
                                End If
                                ItemCount = ItemCount + 1
                            End If
                        Else
                            MessageBox.Show(motoFileName & "の読み込み中にエラーが発生しました。　　" & vbNewLine & "読み飛ばして処理を継続します。", "警告", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        ' Each later BEGIN:VMSG resets all per-message state; without this,
                        ' From/To, SMS settings and flags of the previous message would carry into
                        ' the next.
                        If targetLine = "BEGIN:VMSG" Then
                            dataout = ""
                            MessageIDFlg = False
                            XstatusFlg = False
                            VCardCounter = 0
                            TmpFrom = ""
                            TmpTo = ""
                            flgSMS = False
                            SMSEnc = ""
                            SMSType = ""
                            digestFlg = False
                            To_IsAlready = False
                            OtherTitile = False
                            multiTitle = False

                        Else

                            ' After a Subject line, following lines that start with "=?" are
                            ' encoded-word continuations; a leading space turns them into folded
                            ' header lines, and the first other line ends the continuation.
                            If OtherTitile Then
                                If targetLine.StartsWith("=?") Then
                                    targetLine = " " & targetLine
                                Else
                                    OtherTitile = False
                                End If
                            End If

                            ' After a From, To or Reply-To line ending in "?= ", the next line is
                            ' always indented as a continuation; this goes on while lines end in
                            ' "?= " or ",", as in an address list broken after each comma.
                            If multiTitle Then
                                targetLine = " " & targetLine
                                If targetLine.EndsWith("?= ") = False And targetLine.EndsWith(",") = False Then
                                    multiTitle = False
                                End If
                            End If

                            'ヘッダ行を抽出して処理
                            tmpSplit = Split(targetLine, ": ")
                            ' The ": " split recognises mail headers; the original Message-Id line
                            ' only sets MessageIDFlg and is not copied, since a new id is added
                            ' when the message is stored.
                            tmpHead = tmpSplit(0)

                            If tmpHead.ToLower = "message-id" Then
                                MessageIDFlg = True
                            Else

                                If tmpHead.ToLower = "x-vmgviewer-status" Then
                                    XstatusFlg = True
                                End If

                                If targetLine = "X-JPG-MSGTYPE:DIGEST" Then
                                    digestFlg = True
                                End If

                                'Toが複数行存在する場合の対応
                                If tmpHead.ToLower = "to" And To_IsAlready = True Then
                                Else
                                    ' Only the first To header of a message is kept; any later
                                    ' line whose name is To is dropped entirely, skipping all the
                                    ' handling below.
                                    If tmpHead.ToLower = "to" Then
                                        To_IsAlready = True
                                    End If

                                    If targetLine = "BEGIN:VCARD" Then
                                        VCardCounter = VCardCounter + 1
                                    End If

                                    '★★アプリケーションデータ処理
                                    tmpSplit = Split(targetLine, ":")
                                    ' A second split on ":" without a space picks out vCard and
                                    ' vMessage property names such as TEL, EMAIL or X-IRMC-TYPE,
                                    ' whose values follow the colon directly.
                                    tmpHead = tmpSplit(0)
                                    'MMS送信文タイトルの場合
                                    If tmpHead = "X-JPG-DIGESTDATA" Then
                                        ' In a digest, the following lines are joined without a
                                        ' separator until BEGIN:VCARD, which is attached after a
                                        ' CR, or until the end of the file.
                                        If digestFlg Then
                                            Do While targetStream.Peek() > -1
                                                backupLineTmp = targetStream.ReadLine
                                                tmpLine = tmpLine + 1
                                                If backupLineTmp = "BEGIN:VCARD" Then
                                                    targetLine = targetLine & vbCr & backupLineTmp
                                                    Exit Do
                                                End If
                                                targetLine = targetLine & backupLineTmp
                                            Loop
                                        End If
                                    End If

                                    'タイトルが次の行に続く場合の処理
                                    If tmpHead.ToLower = "x-jpg-foldername;charset=shift_jis;encoding=quoted-printable" _
                                        Or tmpHead.ToLower = "x-vfg-foldername;charset=shift_jis;encoding=quoted-printable" _
                                        Or tmpHead.ToLower = "x-s-foldername;charset=shift_jis;encoding=quoted-printable" Then
                                        ' Quoted-printable marks a soft line break with a trailing
                                        ' "="; the first line's "=" is removed and following lines
                                        ' are appended until one does not end in "=" or the file
                                        ' ends.
                                        If targetLine.EndsWith("=") Then
                                            targetLine = targetLine.Remove(Len(targetLine) - 1, 1)
                                            Do
                                                line2 = targetStream.ReadLine
                                                tmpLine = tmpLine + 1
                                                targetLine = targetLine & line2
                                            Loop Until line2 Is Nothing OrElse line2.EndsWith("=") = False
                                        End If
                                    End If
                                    If tmpHead = "X-IRMC-TYPE" Then
                                        ' tmpSplit(1) is the text after the first colon, so
                                        ' "X-IRMC-TYPE:SMS" sets flgSMS and any other type clears
                                        ' it.
                                        If tmpSplit(1) = "SMS" Then
                                            flgSMS = True
                                        Else
                                            flgSMS = False
                                        End If

                                    End If
                                    If tmpHead = "TEL" Or tmpHead = "EMAIL" Then

                                        If tmpSplit(1) <> "" Then
                                            If VCardCounter = 1 Then
                                                TmpFrom = "From: <" & tmpSplit(1) & ">" & vbNewLine
                                            ElseIf VCardCounter = 2 Then
                                                TmpTo = "To: <" & tmpSplit(1) & ">" & vbNewLine
                                            End If
                                        End If
                                    End If

                                    'charset=shift_jisの処理
                                    'encoding=quoted-printable,base64の処理
                                    If flgSMS = True Then


                                        ' In an SMS, bare parameter lines such as
                                        ' charset=shift_jis or encoding=base64 (case-insensitive,
                                        ' charset with or without quotes) only set SMSEnc or
                                        ' SMSType; Continue Do keeps them out of dataout because
                                        ' the headers are rebuilt at END:VBODY.
                                        kana = Chr(34)
                                        Select Case targetLine.ToLower
                                            Case "charset=shift_jis", "charset=" & kana & "shift_jis" & kana
                                                SMSEnc = "sjis"
                                                Continue Do
                                            Case "charset=iso-2022-jp", "charset=" & kana & "iso-2022-jp" & kana
                                                SMSEnc = "iso"
                                                Continue Do
                                            Case "encoding=quoted-printable", "content-transfer-encoding:quoted-printable", "content-transfer-encoding: quoted-printable"
                                                SMSType = "qp"
                                                Continue Do
                                            Case "encoding=base64", "content-transfer-encoding:base64", "content-transfer-encoding: base64"
                                                SMSType = "b64"
                                                Continue Do
                                        End Select
                                    End If

                                    'Content-Type: text/plain
                                    If targetLine = "Content-Type: text/plain;" Then
                                        ' In a digest, a "Content-Type: text/plain;" line is
                                        ' joined with the line after it, which holds its
                                        ' parameters, into one header line.
                                        If digestFlg Then
                                            targetLine = targetLine & targetStream.ReadLine
                                            tmpLine = tmpLine + 1
                                        End If
                                    End If

                                    'Content-Type: image/jpeg;が出たらtransフラグをセットする
                                    If targetLine = "Content-Type: image/jpeg;" Then
                                        trans = True
                                    Else
                                        'trans文字列に変換する文字列が含まれている場合、nameダブルクォート処理を施す
                                        If InStr(targetLine, "name==?") > 0 Then
                                            targetLine = Replace(targetLine, "name==?", "name=" & Chr(34) & "=?")
                                            targetLine = targetLine & Chr(34)
                                        End If
                                        'Content-Type: image/jpeg;以外の宣言が出たらtransフラグを解除する
                                        trans = False
                                    End If

                                    ' Subject, From, To and Reply-To lines switch on the
                                    ' continuation handling above for the lines that follow them.
                                    If tmpHead.ToLower = "subject" Then
                                        OtherTitile = True
                                    End If

                                    If tmpHead.ToLower = "from" Or tmpHead.ToLower = "to" Or tmpHead.ToLower = "reply-to" Then
                                        If targetLine.EndsWith("?= ") Then
                                            multiTitle = True
                                        End If
                                    End If

                                    ' A Content-Disposition line is dropped together with the line
                                    ' right after it, which is read and discarded unchecked.
                                    If tmpHead = "Content-Disposition" Then
                                        targetStream.ReadLine()
                                        tmpLine = tmpLine + 1
                                    Else

                                        ' Every other line is kept as it is with CRLF, so dataout
                                        ' holds the message in read order with the header fixes
                                        ' above applied.
                                        dataout = dataout & targetLine & vbNewLine
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop

                targetStream.Close()
            End If
' .eml files skipped for a read or date error jump here, straight to the next file.
NextItem:
        Next


        ' kazu includes .eml lines that never add to tmpLine, so the bar is set to 100 here
        ' explicitly.
        frmRun1.ProgressBar1.Value = 100
        frmRun1.Label2.Text = frmRun1.ProgressBar1.Value
        frmRun1.ProgressBar1.Refresh()
        frmRun1.Label2.Refresh()
        frmRun1.Label1.Text = "インデックスを作成しています．．．" & vbNewLine & vbNewLine & "しばらくお待ち下さいm(_ _)m"
        frmRun1.Label1.Refresh()

        Dim fileOBJ As IO.FileInfo
        ' temp.tmp exists only if some .vmg message was built; it is removed once all files are
        ' done.
        If File.Exists(tmpPath) Then
            fileOBJ = New IO.FileInfo(tmpPath)
            fileOBJ.Delete()
        End If

        '★全てのファイルの解析が完了したらインデックスを作成する
        IndexRebuild(folder)

        ' Selecting the child node that matches the folder written to, followed by sub_ListView,
        ' shows the imported mail; Nodes(0).Nodes(1) is used for the send box and
        ' Nodes(0).Nodes(0) otherwise.
        If motoFolderType = "send" Then
            TreeView1.SelectedNode = TreeView1.Nodes.Item(0).Nodes(1)
        Else
            TreeView1.SelectedNode = TreeView1.Nodes.Item(0).Nodes(0)
        End If
        TreeView1.Refresh()
        sub_ListView()

        frmRun1.Label1.Text = "振り分け処理を実行しています．．．" & vbNewLine & vbNewLine & "しばらくお待ち下さいm(_ _)m"
        frmRun1.Label1.Refresh()

        ' Sorting runs only when optAutoFilter is "1", by calling the filter menu's handler with
        ' this click's sender and arguments while the progress window is still open.
        If optAutoFilter = "1" Then
            menufilter_Click(sender, e)

        End If

        frmRun1.Close()
        Exit Sub
ErrHander:
        ' Error 5 is reported as too many selected files. Every other error gets the generic abort
        ' message, and the .vmg being read and the progress form are closed in both cases.
        If Not targetStream Is Nothing Then targetStream.Close()
        If Err.Number = 5 Then
            msg = "選択されたファイルが多すぎて処理を続行できません。　　" & vbNewLine
            msg = msg & "フォルダを指定して開くか、選択するファイルの数を減らしてやり直して下さい。　　"

            MessageBox.Show(msg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            msg = "読み込み中に想定外のエラーが発生しました。　　" & vbNewLine
            msg = msg & "処理を中断します。。　　"
            MessageBox.Show(msg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ' On the error path temp.tmp, the index and the tree view are left as they were when the
        ' error hit, and files already written stay in the folder.
        frmRun1.Close()
    End Sub

End Class
