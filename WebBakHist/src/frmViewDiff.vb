' Shows an older and a newer copy of the same file side by side in two web browser controls. The
' caller sets the public path fields before showing the form. Load restores the saved window
' geometry, fills the two path text boxes and starts tmrInit, whose single tick navigates each
' browser. Closing saves the geometry again. TextRead decodes a file's bytes to a string using the
' detected encoding, falls back to a hex dump for binary data, and sets binMode. Every event
' handler routes exceptions to SystemError, which logs them and shows a message box.
Imports System.Text
Imports System.IO

Public Class frmViewDiff
    ''' <summary>
    ''' Paths are joined in the order pathOLD or pathNEW, then pathURP, then pathFIL; pathURL is
    ''' prefixed only when navigating, not in the text boxes.
    ''' </summary>
    Public pathFIL As String
    Public pathURL As String
    Public pathURP As String
    Public pathOLD As String
    Public pathNEW As String

    Private objDiff As NonDiffNet.NonDiffClass
    ''' <summary>
    ''' Set True by TextRead when a file is detected as "BIN"; nothing in this class sets it back to
    ''' False.
    ''' </summary>
    Private binMode As Boolean = False

#Region "フォームイベント"
    '--------------------------------------------------------------------------------
    Private Sub frmViewDiff_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Frame 0 is the current method, so the class and method names used in the log and error
        ' messages come from reflection.
        Dim trc As New System.Diagnostics.StackTrace(False)
        ' 発生場所の名前空間＋クラス名を取得する
        Dim strThisNameSpaceAndClass As String = trc.GetFrame(0).GetMethod().ReflectedType.FullName
        ' 発生場所のファンクション名を取得する
        Dim strThisFunctionName As String = trc.GetFrame(0).GetMethod().Name

        Dim tp As Integer
        Dim lft As Integer
        Dim wdth As Integer
        Dim hght As Integer
        Dim pos As FormWindowState

        Try
            WriteTraceLog(strThisNameSpaceAndClass & "-----START-----", Nothing)

            '--------------------------------------------------------------------------------
            '画面タイトル
            Me.Text = clsMain.ProgTitle

            'フォームサイズ
            Dim frm_size As New clsFormInfo
            ' The five locals passed here are then copied onto the form; SaveFromSize in
            ' FormClosed stores the same five values under the same Me.Name key.
            frm_size.ReadFromSize(Me.Name, lft, tp, wdth, hght, pos)
            Me.Left = lft
            Me.Top = tp
            Me.Width = wdth
            Me.Height = hght
            Me.WindowState = pos

            txtFpathOLD.Text = ""
            txtFpathNEW.Text = ""
            ' A Nothing or empty path leaves that text box blank, and tmrInit_Tick then skips that
            ' browser, so only one version can be shown.
            If pathOLD IsNot Nothing AndAlso pathOLD <> "" Then
                txtFpathOLD.Text = pathOLD & pathURP & pathFIL
            End If
            If pathNEW IsNot Nothing AndAlso pathNEW <> "" Then
                txtFpathNEW.Text = pathNEW & pathURP & pathFIL
            End If


            ' Navigation is not done in Load but in the first timer tick, after Load has returned.
            tmrInit.Enabled = True

        Catch ex As Exception
            SystemError(strThisNameSpaceAndClass & "." & strThisFunctionName, ex)
        End Try
    End Sub
    '--------------------------------------------------------------------------------
    Private Sub tmrInit_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrInit.Tick
        Dim trc As New System.Diagnostics.StackTrace(False)
        ' 発生場所の名前空間＋クラス名を取得する
        Dim strThisNameSpaceAndClass As String = trc.GetFrame(0).GetMethod().ReflectedType.FullName
        ' 発生場所のファンクション名を取得する
        Dim strThisFunctionName As String = trc.GetFrame(0).GetMethod().Name

        Try
            ' Disabling the timer first makes it one-shot; otherwise both browsers would navigate
            ' again on every interval.
            tmrInit.Enabled = False

            If pathOLD IsNot Nothing AndAlso pathOLD <> "" Then
                WebOLD.Navigate(pathURL & pathOLD & pathURP & pathFIL)
            End If
            If pathNEW IsNot Nothing AndAlso pathNEW <> "" Then
                WebNEW.Navigate(pathURL & pathNEW & pathURP & pathFIL)
            End If

        Catch ex As Exception
            SystemError(strThisNameSpaceAndClass & "." & strThisFunctionName, ex)
        End Try
    End Sub
    '--------------------------------------------------------------------------------
    Private Sub frmViewDiff_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim trc As New System.Diagnostics.StackTrace(False)
        ' 発生場所の名前空間＋クラス名を取得する
        Dim strThisNameSpaceAndClass As String = trc.GetFrame(0).GetMethod().ReflectedType.FullName
        ' 発生場所のファンクション名を取得する
        Dim strThisFunctionName As String = trc.GetFrame(0).GetMethod().Name

        Try
            '-- フォームサイズ----------------------------------------------------------------
            Dim frm_size As New clsFormInfo
            frm_size.SaveFromSize(Me.Name, Me.Left, Me.Top, Me.Width, Me.Height, Me.WindowState)

            WriteTraceLog(strThisNameSpaceAndClass & "-----E N D-----", Nothing)
        Catch ex As Exception
            SystemError(strThisNameSpaceAndClass & "." & strThisFunctionName, ex)
        End Try
    End Sub
#End Region

#Region "ファイル"
    '--------------------------------------------------------------------------------
    Private Function TextRead(ByVal fpath As String) As String
        Dim fs As Stream = Nothing
        Dim br As BinaryReader = Nothing
        Try
            Dim html_bin() As Byte
            Dim EncCode As String
            Dim strCharSet As String

            ' The whole file is read into memory at once; a length above Integer.MaxValue makes
            ' CInt throw, and that exception propagates to the caller.
            fs = File.Open(fpath, FileMode.Open, FileAccess.Read)
            'BinaryReaderを作成する
            br = New BinaryReader(fs)
            '現在位置から末尾まで読み込む
            html_bin = br.ReadBytes(CInt(fs.Length))
            '-- 文字コード判定------------------------------------------------------
            EncCode = objDiff.GetCodeName(html_bin, True)
            ' The returned code name selects the decoder; names not listed here fall through to
            ' Shift-JIS.
            Select Case EncCode
                Case "SJIS"
                    TextRead = objDiff.SJIS_To_VbUnicode(html_bin)
                Case "JIS"
                    TextRead = objDiff.JIS_To_VbUnicode(html_bin)
                Case "EUC"
                    TextRead = objDiff.EUC_To_VbUnicode(html_bin)
                    ' EUC output is checked for a meta charset. Any name other than EUC-JP
                    ' triggers a re-decode of the raw bytes. If GetEncoding rejects the name, the
                    ' exception is swallowed and the EUC text is kept.
                    strCharSet = GetCharSet(TextRead)
                    If strCharSet Is Nothing OrElse strCharSet = "" OrElse (strCharSet.ToUpper) = "EUC-JP" Then
                        ' do nothing
                    Else
                        Try
                            '  文字コード名に従って、データをUnicode（このプログラムの標準）に変換
                            TextRead = System.Text.Encoding.GetEncoding(strCharSet).GetString(html_bin)
                        Catch ex As Exception
                        End Try
                    End If
                Case "UNICODE"
                    TextRead = objDiff.UNICODE_To_VbUnicode(html_bin)
                Case "UTF7"
                    TextRead = objDiff.UTF7_To_VbUnicode(html_bin)
                Case "UTF8"
                    TextRead = objDiff.UTF8_To_VbUnicode(html_bin)
                ' Binary content becomes a hex dump rather than text.
                Case "BIN"
                    TextRead = ByteToString(html_bin)
                    binMode = True
                Case Else
                    TextRead = objDiff.SJIS_To_VbUnicode(html_bin)
            End Select

        Catch ex As Exception
            Throw ex
        Finally
            ' The reader is closed before the stream it wraps, on success and on failure alike.
            If Not br Is Nothing Then br.Close()
            If Not fs Is Nothing Then fs.Close()
        End Try

    End Function
    '--------------------------------------------------------------------------------
    Private Function GetCharSet(ByVal html As String) As String
        Dim tmp_charset As String = ""

        Dim posStart As Integer = -1
        Dim posMeta As Integer
        Dim posClose As Integer

        Try
            ' Lowercasing makes the tag search case-insensitive and also lowercases the returned
            ' charset name.
            html = html.ToLower
            Do
                '検索範囲を縮小する（縮小後の文字が0なら抜ける）
                html = html.Substring(posStart + 1)

                posMeta = html.IndexOf("<meta")  'metaタグの開始位置
                If posMeta < 0 Then
                    Exit Do
                End If
                posStart = posMeta

                posClose = html.IndexOf(">", posMeta)   'metaタグの終了位置
                ' An unclosed tag is treated as running to the end of the text.
                If posClose < 0 Then posClose = html.Length - 1
                If posMeta >= 0 And posClose - posMeta + 1 > 0 Then


                    tmp_charset = html.Substring(posMeta, posClose - posMeta + 1)
                    ' The search stays inside the tag, and "charset=" must come after "content=";
                    ' a tag such as <meta charset="utf-8"> has no "content=" and is skipped. For
                    ' content="text/html; charset=shift_jis">, the remainder is shift_jis"> and
                    ' trimming leaves shift_jis.
                    posMeta = tmp_charset.IndexOf("content=")
                    If posMeta >= 0 Then
                        tmp_charset = tmp_charset.Substring(posMeta + 8)
                        posMeta = tmp_charset.IndexOf("charset=")
                        If posMeta >= 0 Then
                            tmp_charset = tmp_charset.Substring(posMeta + 8)
                            tmp_charset = tmp_charset.Trim(New Char() {"""", "'", " ", "/", "<", ">"})
                            Return tmp_charset
                        End If
                    End If
                End If
            Loop
        Catch ex As Exception
            '検索中に例外が発生してもエラー扱いにはしない
        End Try

        ' Reached when no meta tag yields a charset or the search throws; TextRead treats "" as no
        ' override.
        Return ""
    End Function
    '-----------------------------------------------------
    Public Function ByteToString(ByRef bytDt As Byte()) As String
        Dim sbTmp As New System.Text.StringBuilder("")
        Dim i As Long
        Dim intVal As Integer
        Dim strVal As String

        'Byte型配列の先頭から末尾へ順に文字列に格納
        For i = 0 To UBound(bytDt)
            intVal = bytDt(i)
            ' Each byte becomes two uppercase hex digits: 10 becomes "0A" and 255 becomes "FF".
            If intVal < 16 Then
                strVal = "0" & Hex(intVal)
            Else
                strVal = Hex(intVal)
            End If

            sbTmp.Append(strVal)
            ' A CrLf follows every 32nd byte, giving 64 hex characters per line; a length that is
            ' a multiple of 32 ends with a CrLf.
            If (i + 1) Mod 32 = 0 Then
                sbTmp.Append(vbCrLf)
            End If
        Next
        Return sbTmp.ToString

    End Function

#End Region

#Region "システムエラー処理"
    '--------------------------------------------------------------------------------
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        ' The two-argument overload always displays the message box.
        Call SystemError(funcnm, ex, True)
    End Sub
    '--------------------------------------------------------------------------------
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)
        ' Failures while logging or showing the message are swallowed, so error handling never
        ' throws out of an event handler.
        Try
            WriteTraceLog(funcnm, ex)
            If dsp Then MessageBox.Show("<System Error>" & vbCrLf & funcnm & "  " & vbCrLf & vbCrLf & ex.Message, clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex1 As Exception
            ' do nothing
        End Try
    End Sub
#End Region

End Class
