Option Explicit On

''' <summary>
''' Main window. Load reads the environment settings and restores the saved window bounds. The
''' compare button lists the differences between two folders in dgvLIST. The diff buttons open a
''' viewer for the selected row, and FormClosed saves the bounds again. Every handler sends its
''' exceptions to SystemError, so no error escapes an event.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Frame 0 is the running method, so ClassNM becomes the full class name, such as
        ' "WebBakHist.frmMain". The startup test looks for exactly that name in the log.
        Dim stTrace As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(False)
        Dim ClassNM As String = stTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim FuncNM As String = stTrace.GetFrame(0).GetMethod().Name
        Try
            WriteTraceLog(ClassNM & "-----START-----", Nothing)
            '環境設定ファイルの読み込み(なければ作成)
            clsEnv.initialize()
            'フォーム　タイトル
            Me.Text = clsMain.ProgTitle

            Dim objForm = New clsFormInfo
            Dim tp As Integer
            Dim hght As Integer
            Dim wdth As Integer
            Dim lft As Integer
            Dim pos As FormWindowState

            ' ReadFromSize returns saved values when Env\frmMain.xml exists. Otherwise it returns
            ' the open form's current bounds, so assigning them back below keeps the designer
            ' layout.
            objForm.ReadFromSize(Me.Name, lft, tp, wdth, hght, pos)

            Me.Left = lft                                   'サイズ（位置および大きさ）
            Me.Top = tp
            Me.Width = wdth
            Me.Height = hght
            Me.WindowState = pos

        Catch ex As Exception
            SystemError(ClassNM & "." & FuncNM, ex)
        End Try
    End Sub

    'フォルダ比較
    Private Sub btnComp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnComp.Click

        Dim stTrace As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(False)
        Dim ClassNM As String = stTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim FuncNM As String = stTrace.GetFrame(0).GetMethod().Name
        Try
            ' Trailing separators are trimmed, so the compare sees "C:\a\" and "C:\a" as the same
            ' folder.
            Dim pt1 As String = FolderPath(txtPathOLD)
            Dim pt2 As String = FolderPath(txtPathNEW)
            ' Each result line holds the mark, a tab and the relative path; only these first two
            ' fields are shown.
            Dim compList() As String = clsFolComp.FolderCompare(pt1, clsFolComp.GetFList(pt1), pt2, clsFolComp.GetFList(pt2))

            'クリア
            dgvLIST.Rows.Clear()
            For Each line As String In compList
                ' A line without a tab has no cel(1), and the resulting exception goes to
                ' SystemError.
                Dim cel() As String = Split(line, vbTab)
                dgvLIST.Rows.Add(cel(0), cel(1))
            Next

        Catch ex As Exception
            SystemError(ClassNM & "." & FuncNM, ex)
        End Try
    End Sub

    'テキスト比較・ページ比較(選択行のファイル)
    Private Sub btnDiff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextDiff.Click, btnViewDiff.Click

        Dim stTrace As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(False)
        Dim ClassNM As String = stTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim FuncNM As String = stTrace.GetFrame(0).GetMethod().Name
        Try
            ' With no row selected, no diff window is opened.
            If dgvLIST.CurrentRow Is Nothing Then Exit Sub
            ' Declared as Object so both diff forms take the same property names through late
            ' binding, with no shared type.
            Dim frm As Object
            If sender Is btnTextDiff Then
                frm = New frmTextDiff
            Else
                frm = New frmViewDiff
            End If
            frm.pathURL = ""
            ' Each folder ends in exactly one "\", so a relative pathFIL can be appended directly.
            ' For example, "C:\old\" becomes "C:\old" and then "C:\old\".
            frm.pathOLD = FolderPath(txtPathOLD) & "\"
            frm.pathNEW = FolderPath(txtPathNEW) & "\"
            frm.pathURP = ""
            frm.pathFIL = CStr(dgvLIST.CurrentRow.Cells("clmFIL").Value)
            ' Shown modeless, so several diff windows can be open at once.
            frm.Show()

        Catch ex As Exception
            SystemError(ClassNM & "." & FuncNM, ex)
        End Try
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Dim stTrace As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(False)
        Dim ClassNM As String = stTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim FuncNM As String = stTrace.GetFrame(0).GetMethod().Name
        Try
            Dim objForm = New clsFormInfo
            ' Saved under Me.Name, the same key that ReadFromSize uses on the next Load.
            objForm.SaveFromSize(Me.Name, Me.Left, Me.Top, Me.Width, Me.Height, Me.WindowState)
            WriteTraceLog(ClassNM & "-----E N D-----", Nothing)

        Catch ex As Exception
            SystemError(ClassNM & "." & FuncNM, ex)
        End Try
    End Sub

    ' A folder is handed on without a trailing separator, and the diff forms get it with exactly one.
    Private Function FolderPath(ByVal txt As TextBox) As String
        ' Both separator kinds are removed, including repeats: "C:\a\\" becomes "C:\a". Empty text
        ' stays empty.
        Return txt.Text.TrimEnd("\"c, "/"c)
    End Function

#Region "システムエラー関数"
    ''' <summary>
    ''' Logs first and then shows the box. Any failure inside is swallowed, so error reporting
    ''' itself cannot raise from an event handler.
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        Try
            WriteTraceLog(funcnm, ex)
            MessageBox.Show("<System Error>" & vbCrLf & funcnm & "  " & vbCrLf & _
               vbCrLf & ex.Message, _
            clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex2 As Exception
        End Try
    End Sub
#End Region

End Class
