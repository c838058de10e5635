' Compares two stored copies of one file and shows the result line by line in the dgvCOMP grid;
' each copy's full path is pathURL, then a version folder (pathOLD or pathNEW), then pathURP and
' pathFIL. Load restores the window geometry and the filter checkbox, creates the NonDiffNet
' engine and starts tmrInit. The timer tick reads both files through TextRead, builds a diff table
' and hands it to DspDiffList. btnSaiteki repeats the comparison with several parameter values.
' Every path shares one table shape, String(4, n): row 0 is a header, column 0 holds ADD/DEL/UPD
' or nothing, columns 1 and 3 hold line numbers, and columns 2 and 4 hold text.
Option Explicit On

Imports System.IO

Public Class frmTextDiff
    ''' <summary>
    ''' Path pieces that the caller sets before showing the form; the text boxes show everything
    ''' except the pathURL prefix.
    ''' </summary>
    Public pathFIL As String
    Public pathURL As String
    Public pathURP As String
    Public pathOLD As String
    Public pathNEW As String

    ''' <summary>
    ''' Created in InitNonDiff during Load; TextRead needs it for charset detection, so it must
    ''' exist before tmrInit fires.
    ''' </summary>
    Private objDiff As NonDiffNet.NonDiffClass
    ''' <summary>
    ''' TextRead sets this True when either file is detected as "BIN". Nothing in this form sets it
    ''' back, so later btnSaiteki clicks also compare in hex mode.
    ''' </summary>
    Private binMode As Boolean = False
    Private Sub frmTextDiff_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim stTrace As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(False)
        Dim ClassNM As String = stTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim FuncNM As String = stTrace.GetFrame(0).GetMethod().Name
        Try
            WriteTraceLog(ClassNM & "-----START-----", Nothing)
            'フォーム　タイトル
            Me.Text = clsMain.ProgTitle

            Dim objForm = New clsFormInfo
            Dim tp As Integer
            Dim hght As Integer
            Dim wdth As Integer
            Dim lft As Integer

            Dim pos As FormWindowState

            ' ReadFromSize fills the five ByRef variables; SaveFromSize in FormClosed writes back
            ' the same five values.
            objForm.ReadFromSize(Me.Name, lft, tp, wdth, hght, _
                pos)

            Me.Left = lft                                   'サイズ（位置および大きさ）
            Me.Top = tp
            Me.Width = wdth
            Me.Height = hght
            Me.WindowState = pos

            'クリア
            dgvCOMP.Rows.Clear()

            ' If this changes the checkbox, CheckedChanged fires; the grid is empty at that point,
            ' so only the setting is saved again.
            chkDiffNomi.Checked = clsEnv.Fields.DiffNomi2

            txtFpathOLD.Text = ""
            txtFpathNEW.Text = ""
            ' An empty or missing version folder leaves its box blank, and in the tick its buffer
            ' stays empty, so every line of the other side is marked ADD or DEL.
            If pathOLD IsNot Nothing AndAlso pathOLD <> "" Then
                txtFpathOLD.Text = pathOLD & pathURP & pathFIL
            End If
            If pathNEW IsNot Nothing AndAlso pathNEW <> "" Then
                txtFpathNEW.Text = pathNEW & pathURP & pathFIL
            End If

            'ＮｏｎＤｉｆｆライブラリーのインスタンス作成
            InitNonDiff()
            '５００ミリ秒後に画面表示
            tmrInit.Enabled = True


        Catch ex As Exception
            SystemError(ClassNM & "." & FuncNM, ex)
        End Try
    End Sub

    '初期設定
    Private Sub tmrInit_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrInit.Tick

        Dim stTrace As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(False)
        Dim ClassNM As String = stTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim FuncNM As String = stTrace.GetFrame(0).GetMethod().Name
        Try
            ' Disabled first so the comparison runs once, not on every interval.
            tmrInit.Enabled = False

            Dim buf1 As String = ""
            Dim buf2 As String = ""

            If pathOLD IsNot Nothing AndAlso pathOLD <> "" Then
                ' A missing file is not an error; its buffer stays "" and is compared as empty
                ' text.
                If File.Exists(pathURL & pathOLD & pathURP & pathFIL) = True Then
                    buf1 = TextRead(pathURL & pathOLD & pathURP & pathFIL)
                End If
            End If
            If pathNEW IsNot Nothing AndAlso pathNEW <> "" Then
                If File.Exists(pathURL & pathNEW & pathURP & pathFIL) = True Then
                    buf2 = TextRead(pathURL & pathNEW & pathURP & pathFIL)
                End If
            End If

            'ＮｏｎＤｉｆｆエンジン比較処理呼び出し
            Dim objDiffList(,) As String
            ' binMode is tested only after both reads, so a binary result from either file
            ' switches the whole comparison to hex lines.
            If binMode = False Then

                Dim addColFlg As Boolean = False
                ' The fourth argument is 7 here; btnSaiteki tries values from 10 down to 1
                ' instead.
                objDiffList = objDiff.NonDiff(buf1, buf2, addColFlg, 7, 1, 1, "file0", "file1")
            Else
                Dim bf1() As String = New String() {}
                Dim bf2() As String = New String() {}
                ' Dropping one trailing CrLf stops Split from adding an empty last element; for
                ' example "a" & vbCrLf & "b" & vbCrLf splits to {"a","b"}. A hex dump whose length
                ' is a multiple of 32 bytes ends this way.
                If buf1.Length >= 2 Then
                    If buf1.Substring(buf1.Length - 2, 2) = vbCrLf Then
                        buf1 = buf1.Substring(0, buf1.Length - 2)
                    End If
                End If
                ' Empty text keeps the empty array (UBound -1, zero lines); Split("") would
                ' instead return one empty element.
                If buf1 <> "" Then
                    bf1 = Split(buf1, vbCrLf)
                End If
                If buf2.Length >= 2 Then
                    If buf2.Substring(buf2.Length - 2, 2) = vbCrLf Then
                        buf2 = buf2.Substring(0, buf2.Length - 2)
                    End If
                End If
                If buf2 <> "" Then
                    bf2 = Split(buf2, vbCrLf)
                End If
                ' The table gets as many rows as the longer side. With 3 old and 5 new lines,
                ' mxCnt = 5 and the ReDim gives rows 0 to 5.
                Dim mxCnt As Long = UBound(bf1) + 1
                If mxCnt < UBound(bf2) + 1 Then
                    mxCnt = UBound(bf2) + 1
                End If
                ReDim objDiffList(4, mxCnt)

                objDiffList(0, 0) = "区分"
                objDiffList(1, 0) = "NO"
                objDiffList(2, 0) = "file1"
                objDiffList(3, 0) = "NO"
                objDiffList(4, 0) = "file2"
                Dim n As Long
                ' The comparison is purely positional: line n is compared only with line n, with
                ' no realignment after an insertion.
                For n = 1 To mxCnt
                    If (n - 1) <= UBound(bf1) Then
                        objDiffList(1, n) = n
                        objDiffList(2, n) = bf1(n - 1)
                    End If
                    If (n - 1) <= UBound(bf2) Then
                        objDiffList(3, n) = n
                        objDiffList(4, n) = bf2(n - 1)
                    End If
                    ' A side past its last line is Nothing, and VB treats Nothing as equal to "".
                    ' With old = {"a","b"} and new = {"a","c","d"}: row 2 becomes UPD, row 3
                    ' becomes ADD, and row 1 keeps an empty kind.
                    If objDiffList(2, n) = "" And objDiffList(4, n) <> "" Then
                        objDiffList(0, n) = "ADD"
                    ElseIf objDiffList(2, n) <> "" And objDiffList(4, n) = "" Then
                        objDiffList(0, n) = "DEL"
                    ElseIf objDiffList(2, n) <> objDiffList(4, n) Then
                        objDiffList(0, n) = "UPD"
                    End If
                Next
            End If
            'DataGridViewへ比較結果を表示
            DspDiffList(objDiffList)

        Catch ex As Exception
            SystemError(ClassNM & "." & FuncNM, ex)
        End Try
    End Sub

    '妥協最適化
    Private Sub btnSaiteki_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaiteki.Click

        Dim stTrace As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(False)
        Dim ClassNM As String = stTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim FuncNM As String = stTrace.GetFrame(0).GetMethod().Name
        Try
            Dim buf1 As String = ""
            Dim buf2 As String = ""

            Dim saitekiList(,) As String

            If pathOLD IsNot Nothing AndAlso pathOLD <> "" Then
                If File.Exists(pathURL & pathOLD & pathURP & pathFIL) = True Then
                    buf1 = TextRead(pathURL & pathOLD & pathURP & pathFIL)
                End If
            End If
            If pathNEW IsNot Nothing AndAlso pathNEW <> "" Then
                If File.Exists(pathURL & pathNEW & pathURP & pathFIL) = True Then
                    buf2 = TextRead(pathURL & pathNEW & pathURP & pathFIL)
                End If
            End If
            ReDim saitekiList(4, -1)

            Dim xCnt As Integer
            Dim sLst(,) As String

            If binMode = False Then
                Dim addColFlg As Boolean = False
                Dim dfCnt As Integer
                Dim cCul As Integer
                ' The result for value 10 is the baseline; the loop below replaces it only when a
                ' value gives fewer marked rows.
                saitekiList = objDiff.NonDiff(buf1, buf2, addColFlg, 10, 1, 1, "file0", "file1")
                dfCnt = DiffCnt(saitekiList)

                ' The loop stops at the first value whose count rises, and ties keep the earlier
                ' result. With counts 12 (10), 8 (9), 8 (8) and 9 (7), the result from 9 is kept
                ' and the loop exits at 7.
                For cCul = 9 To 1 Step -1
                    sLst = objDiff.NonDiff(buf1, buf2, addColFlg, cCul, 1, 1, "file0", "file1")
                    xCnt = DiffCnt(sLst)
                    If dfCnt > xCnt Then
                        saitekiList = sLst
                        dfCnt = xCnt
                    ElseIf dfCnt < xCnt Then
                        Exit For
                    End If
                Next
            Else
                ' Hex mode takes no parameter to vary, so this branch rebuilds the same positional
                ' table as the tick.
                Dim bf1() As String = New String() {}
                Dim bf2() As String = New String() {}
                If buf1.Length >= 2 Then
                    If buf1.Substring(buf1.Length - 2, 2) = vbCrLf Then
                        buf1 = buf1.Substring(0, buf1.Length - 2)
                    End If
                End If
                If buf1 <> "" Then
                    bf1 = Split(buf1, vbCrLf)
                End If
                If buf2.Length >= 2 Then
                    If buf2.Substring(buf2.Length - 2, 2) = vbCrLf Then
                        buf2 = buf2.Substring(0, buf2.Length - 2)
                    End If
                End If
                If buf2 <> "" Then
                    bf2 = Split(buf2, vbCrLf)
                End If
                Dim mxCnt As Long = UBound(bf1) + 1
                If mxCnt < UBound(bf2) + 1 Then
                    mxCnt = UBound(bf2) + 1
                End If
                ReDim saitekiList(4, mxCnt)

                saitekiList(0, 0) = "区分"
                saitekiList(1, 0) = "NO"
                saitekiList(2, 0) = "file1"
                saitekiList(3, 0) = "NO"
                saitekiList(4, 0) = "file2"
                Dim n As Long
                For n = 1 To mxCnt
                    If (n - 1) <= UBound(bf1) Then
                        saitekiList(1, n) = n
                        saitekiList(2, n) = bf1(n - 1)
                    End If
                    If (n - 1) <= UBound(bf2) Then
                        saitekiList(3, n) = n
                        saitekiList(4, n) = bf2(n - 1)
                    End If
                    If saitekiList(2, n) = "" And saitekiList(4, n) <> "" Then
                        saitekiList(0, n) = "ADD"
                    ElseIf saitekiList(2, n) <> "" And saitekiList(4, n) = "" Then
                        saitekiList(0, n) = "DEL"
                    ElseIf saitekiList(2, n) <> saitekiList(4, n) Then
                        saitekiList(0, n) = "UPD"
                    End If
                Next
            End If

            DspDiffList(saitekiList)

        Catch ex As Exception
            SystemError(ClassNM & "." & FuncNM, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Counts rows 1 to UBound whose kind is non-empty; row 0 (the header) and rows with a Nothing
    ''' kind are not counted.
    ''' </summary>
    Public Function DiffCnt(ByVal diff(,) As String) As Integer
        DiffCnt = 0
        For w As Integer = 1 To UBound(diff, 2)
            If diff(0, w) <> "" Then
                DiffCnt = DiffCnt + 1
            End If
        Next
    End Function

    Private Sub frmTextDiff_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Dim stTrace As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(False)
        Dim ClassNM As String = stTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim FuncNM As String = stTrace.GetFrame(0).GetMethod().Name
        Try
            Dim objForm = New clsFormInfo
            ' Saves the current geometry so the next Load of a form with this Name restores it.
            objForm.SaveFromSize(Me.Name, Me.Left, Me.Top, Me.Width, Me.Height, _
                Me.WindowState)
            WriteTraceLog(ClassNM & "-----E N D-----", Nothing)

        Catch ex As Exception
            SystemError(ClassNM & "." & FuncNM, ex)
        End Try
    End Sub

#Region "補助関数"

    '初期処理関数
    Private Sub InitNonDiff()

        objDiff = New NonDiffNet.NonDiffClass()
    End Sub

    'DiffList一覧へ表示
    Private Sub DspDiffList(ByRef dfList(,) As String)

        'クリア
        dgvCOMP.Rows.Clear()

        Dim logList() As String
        Dim cel() As String
        Dim i As Long
        For i = 1 To UBound(dfList, 2)
            Dim item As DataGridViewRow = New DataGridViewRow()
            item.CreateCells(dgvCOMP)

            ' With the filter on, every row starts hidden, and only ADD/DEL/UPD rows are made
            ' visible again below.
            If chkDiffNomi.Checked = True Then
                item.Visible = False
            Else
                item.Visible = True
            End If
            dgvCOMP.Rows.Add(item)

            'タブ対策
            ReDim cel(1)

            ' Tabs become single spaces before display.
            cel(0) = Replace(dfList(2, i), vbTab, " ")
            cel(1) = Replace(dfList(4, i), vbTab, " ")

            ' Slot 0 is unused. The slots map as 2 = kind, 3 = old number, 4 = old text, 5 = new
            ' text and 6 = new number; note that 5 and 6 are swapped relative to the table.
            ReDim logList(6)
            logList(1) = i
            logList(2) = dfList(0, i)
            logList(3) = dfList(1, i)
            logList(4) = cel(0)
            logList(5) = cel(1)
            logList(6) = dfList(3, i)

            dgvCOMP.Rows.Item(i - 1).Cells("clmUPD").Value = logList(2)
            dgvCOMP.Rows.Item(i - 1).Cells("clmOLD_NO").Value = logList(3)
            dgvCOMP.Rows.Item(i - 1).Cells("clmOLD").Value = logList(4)
            dgvCOMP.Rows.Item(i - 1).Cells("clmNEW_NO").Value = logList(6)
            dgvCOMP.Rows.Item(i - 1).Cells("clmNEW").Value = logList(5)

            ' Marked rows are tinted across every column and forced visible whatever the filter
            ' says; unmarked rows keep the visibility set above.
            If logList(2) = "ADD" Then
                For n As Integer = 0 To dgvCOMP.Columns.Count - 1
                    'ADDの場合
                    dgvCOMP.Rows.Item(i - 1).Cells(n).Style.BackColor = Color.FromArgb(255, 187, 187)
                Next
                dgvCOMP.Rows.Item(i - 1).Visible = True
            ElseIf logList(2) = "DEL" Then
                For n As Integer = 0 To dgvCOMP.Columns.Count - 1
                    'DELの場合
                    dgvCOMP.Rows.Item(i - 1).Cells(n).Style.BackColor = Color.FromArgb(221, 221, 221)
                Next
                dgvCOMP.Rows.Item(i - 1).Visible = True
            ElseIf logList(2) = "UPD" Then
                For n As Integer = 0 To dgvCOMP.Columns.Count - 1
                    'UPDの場合
                    dgvCOMP.Rows.Item(i - 1).Cells(n).Style.BackColor = Color.FromArgb(187, 255, 255)
                Next
                dgvCOMP.Rows.Item(i - 1).Visible = True
            End If
        Next
    End Sub


    ''' <summary>
    ''' Reads the whole file as bytes, then lets GetCodeName pick the decoder. Any name not listed
    ''' falls back to SJIS.
    ''' </summary>
    Private Function TextRead(ByVal fpath As String) As String

        Dim sr As BinaryReader = Nothing
        Dim fs As Stream = Nothing
        Dim bufText As String
        Try
            Dim bufBin() As Byte

            fs = File.Open(fpath, FileMode.Open, FileAccess.Read)
            sr = New BinaryReader(fs)

            bufBin = sr.ReadBytes(CInt(fs.Length))

            'キャラセット毎の処理
            Dim CharCode As String
            ' The detected name decides which converter runs, and a "BIN" result switches the form
            ' into hex mode.
            CharCode = objDiff.GetCodeName(bufBin, True)
            Select Case CharCode
                Case "SJIS"
                    bufText = objDiff.SJIS_To_VbUnicode(bufBin)
                Case "JIS"
                    bufText = objDiff.JIS_To_VbUnicode(bufBin)
                Case "EUC"
                    bufText = objDiff.EUC_To_VbUnicode(bufBin)
                    ' For EUC, a charset declared in a meta tag overrides the result when it is
                    ' neither empty nor EUC-JP. The raw bytes are then decoded again through .NET;
                    ' if that encoding name is unknown, the EUC text is kept.
                    Dim CharSet As String
                    CharSet = GetCharSet(bufText)
                    Select Case CharSet.ToUpper()
                        Case ""
                        Case "EUC-JP"
                        Case Else
                            'ｷｬﾗｸﾀｰ表示
                            Try
                                bufText = System.Text.Encoding.GetEncoding(CharSet).GetString(bufBin)
                            Catch ex As Exception
                            End Try
                    End Select
                Case "UNICODE"
                    bufText = objDiff.UNICODE_To_VbUnicode(bufBin)
                Case "UTF7"
                    bufText = objDiff.UTF7_To_VbUnicode(bufBin)
                Case "UTF8"
                    bufText = objDiff.UTF8_To_VbUnicode(bufBin)
                Case "BIN"
                    'HEX表示
                    bufText = ByteToString(bufBin)
                    ' Shared state: once set, this changes how the tick and btnSaiteki build the
                    ' table.
                    binMode = True
                Case Else
                    bufText = objDiff.SJIS_To_VbUnicode(bufBin)
            End Select
            TextRead = bufText

        Catch ex As Exception
            ' Rethrown so the calling handler's Catch reports it through SystemError.
            Throw ex
        Finally
            ' Runs on success and on failure, so the reader and stream are closed either way.
            If sr IsNot Nothing Then sr.Close()
            If fs IsNot Nothing Then fs.Close()
        End Try

    End Function

    ''' <summary>
    ''' Returns the first charset found in a meta tag that contains "content=", or "" if none is
    ''' found or an exception occurs. The result is lowercase because the input is lowered first.
    ''' </summary>
    Private Function GetCharSet(ByVal html As String) As String
        Dim CharSet As String = ""
        Dim POS As Integer = -1
        Dim sPOS As Integer
        Dim ePOS As Integer
        Try
            html = html.ToLower()
            Do
                ' On the first pass POS is -1, so the whole text is searched. Afterwards the text
                ' is cut just past the previous "<meta", so the next tag is found.
                html = html.Substring(POS + 1)
                sPOS = html.IndexOf("<meta")
                If sPOS < 0 Then Exit Do
                POS = sPOS
                'METAタグを抽出
                ePOS = html.IndexOf(">", sPOS)
                ' An unclosed tag runs to the end of the text.
                If ePOS < 0 Then ePOS = html.Length - 1
                If sPOS >= 0 And (ePOS - sPOS + 1) > 0 Then
                    CharSet = html.Substring(sPOS, ePOS - sPOS + 1)
                    'タグの中から「content」を探す
                    sPOS = CharSet.IndexOf("content=")
                    If sPOS >= 0 Then
                        CharSet = CharSet.Substring(sPOS + 8)
                        'タグの中から「content=」の「charset」を探す
                        sPOS = CharSet.IndexOf("charset=")
                        If sPOS >= 0 Then
                            'CharSetを返す
                            CharSet = CharSet.Substring(sPOS + 8)
                            ' Example: content="text/html; charset=Shift_JIS"> yields shift_jis">
                            ' after the cut, and "shift_jis" after trimming quotes, spaces,
                            ' slashes and angle brackets from both ends.
                            CharSet = CharSet.Trim(""""c, "'"c, " "c, "/"c, "<"c, ">"c)
                            Return CharSet
                        End If
                    End If
                End If
            Loop

        Catch ex As Exception
        End Try
        Return ""
    End Function

#End Region
    ''' <summary>
    ''' Toggles between showing all rows and showing only rows with a non-empty kind, then saves the
    ''' choice in clsEnv.
    ''' </summary>
    Private Sub chkDiffNomi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDiffNomi.CheckedChanged

        Dim stTrace As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(False)
        Dim ClassNM As String = stTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim FuncNM As String = stTrace.GetFrame(0).GetMethod().Name
        Try
            Dim i As Integer

            For i = 0 To dgvCOMP.Rows.Count - 1
                ' AndAlso keeps the Value comparison from running when the cell holds Nothing.
                If Not chkDiffNomi.Checked Or (dgvCOMP.Rows(i).Cells("clmUPD").Value IsNot Nothing AndAlso dgvCOMP.Rows(i).Cells("clmUPD").Value <> "") Then
                    'すべて表示
                    dgvCOMP.Rows(i).Visible = True
                Else
                    '更新のみ表示
                    dgvCOMP.Rows(i).Visible = False
                End If
            Next i
            clsEnv.Fields.DiffNomi2 = chkDiffNomi.Checked
            ' Persists the filter state, which Load reads back as DiffNomi2.
            clsEnv.serialize()
        Catch ex As Exception
            SystemError(ClassNM & "." & FuncNM, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Each byte becomes two uppercase hex digits, with a CrLf after every 32nd byte, so each line
    ''' holds 64 characters. For example, bytes 10 and 255 give "0AFF", and an empty array gives "".
    ''' </summary>
    Public Function ByteToString(ByRef bytDt() As Byte) As String
        Dim i As Long
        Dim strDt As New System.Text.StringBuilder("")
        For i = 0 To UBound(bytDt)
            Dim byteVal As Integer = bytDt(i)
            Dim hexStr As String
            If byteVal < 16 Then
                hexStr = "0" & Hex(byteVal)
            Else
                hexStr = Hex(byteVal)
            End If

            strDt.Append(hexStr)

            If (i + 1) Mod 32 = 0 Then
                strDt.Append(vbCrLf)
            End If

        Next
        Return strDt.ToString

    End Function

#Region "システムエラー関数"
    ''' <summary>
    ''' Shows the error dialog by default.
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        SystemError(funcnm, ex, True)
    End Sub
    ''' <summary>
    ''' Logs the error and optionally shows a dialog; any exception raised while doing so is
    ''' swallowed, so error reporting never throws back into the event handler.
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)

        Try
            WriteTraceLog(funcnm, ex)
            If dsp = True Then
                MessageBox.Show("<System Error>" & vbCrLf & funcnm & "  " & vbCrLf & _
                   vbCrLf & ex.Message, _
                clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex2 As Exception
        End Try
    End Sub
#End Region


End Class
