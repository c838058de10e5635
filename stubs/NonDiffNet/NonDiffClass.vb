' A stand-in for the NonDiffNet library (the line diff and text decoders that frmTextDiff and
' frmViewDiff call), which no registry serves. Only the members that the forms call are here.
Public Class NonDiffClass

    ''' <summary>
    ''' Compares two texts line by line. Row 0 is the header; each further row holds the mark
    ''' (ADD, DEL, UPD or "" for equal lines), the old line's number, the old line, the new line's
    ''' number and the new line. syncCnt equal lines in a row put the two texts back in step after
    ''' a difference. addColFlg, p5 and p6 are taken and not used.
    ''' </summary>
    Public Function NonDiff(ByVal text1 As String, ByVal text2 As String, ByRef addColFlg As Boolean, _
            ByVal syncCnt As Integer, ByVal p5 As Integer, ByVal p6 As Integer, _
            ByVal name1 As String, ByVal name2 As String) As String(,)
        Dim a() As String = SplitLines(text1)
        Dim b() As String = SplitLines(text2)
        Dim rows As New List(Of String())
        If syncCnt < 1 Then syncCnt = 1

        Dim i As Integer = 0
        Dim j As Integer = 0
        Do While i < a.Length Or j < b.Length
            If i < a.Length AndAlso j < b.Length AndAlso a(i) = b(j) Then
                rows.Add(New String() {"", CStr(i + 1), a(i), CStr(j + 1), b(j)})
                i += 1
                j += 1
                Continue Do
            End If
            ' 最も近い同期点(syncCnt行続けて一致、またはどちらかの末尾まで一致)を探す
            Dim i2 As Integer = a.Length
            Dim j2 As Integer = b.Length
            For d As Integer = 1 To (a.Length - i) + (b.Length - j) - 1
                Dim found As Boolean = False
                For k As Integer = 0 To d
                    If IsSync(a, b, i + k, j + d - k, syncCnt) Then
                        i2 = i + k
                        j2 = j + d - k
                        found = True
                        Exit For
                    End If
                Next
                If found Then Exit For
            Next
            ' 変更ブロック: 順に対にしてUPD、残りはDELまたはADD
            Do While i < i2 Or j < j2
                If i < i2 AndAlso j < j2 Then
                    rows.Add(New String() {"UPD", CStr(i + 1), a(i), CStr(j + 1), b(j)})
                    i += 1
                    j += 1
                ElseIf i < i2 Then
                    rows.Add(New String() {"DEL", CStr(i + 1), a(i), "", ""})
                    i += 1
                Else
                    rows.Add(New String() {"ADD", "", "", CStr(j + 1), b(j)})
                    j += 1
                End If
            Loop
        Loop

        Dim ret(4, rows.Count) As String
        Dim hdr() As String = {"区分", "NO", name1, "NO", name2}
        For c As Integer = 0 To 4
            ret(c, 0) = hdr(c)
            For r As Integer = 0 To rows.Count - 1
                ret(c, r + 1) = rows(r)(c)
            Next
        Next
        Return ret
    End Function

    Private Shared Function IsSync(ByVal a() As String, ByVal b() As String, ByVal i As Integer, ByVal j As Integer, ByVal syncCnt As Integer) As Boolean
        Dim r As Integer = 0
        Do While i + r < a.Length AndAlso j + r < b.Length AndAlso a(i + r) = b(j + r)
            r += 1
            If r >= syncCnt Then Return True
        Loop
        Return r > 0 AndAlso (i + r = a.Length OrElse j + r = b.Length)
    End Function

    Private Shared Function SplitLines(ByVal text As String) As String()
        If text Is Nothing OrElse text = "" Then Return New String() {}
        text = text.Replace(vbCrLf, vbLf)
        If text.EndsWith(vbLf) Then text = text.Substring(0, text.Length - 1)
        Return text.Split(CChar(vbLf))
    End Function

    Public Function GetCodeName(ByVal bytes() As Byte, ByVal binCheck As Boolean) As String
        Return NonUrlCheck.modJUDG.JudgeCode(bytes, binCheck)
    End Function

    Public Function SJIS_To_VbUnicode(ByVal bytes() As Byte) As String
        Return System.Text.Encoding.GetEncoding("shift_jis").GetString(bytes)
    End Function

    Public Function JIS_To_VbUnicode(ByVal bytes() As Byte) As String
        Return System.Text.Encoding.GetEncoding("iso-2022-jp").GetString(bytes)
    End Function

    Public Function EUC_To_VbUnicode(ByVal bytes() As Byte) As String
        Return System.Text.Encoding.GetEncoding("euc-jp").GetString(bytes)
    End Function

    Public Function UNICODE_To_VbUnicode(ByVal bytes() As Byte) As String
        Return System.Text.Encoding.Unicode.GetString(bytes)
    End Function

    Public Function UTF7_To_VbUnicode(ByVal bytes() As Byte) As String
        Return System.Text.Encoding.UTF7.GetString(bytes)
    End Function

    Public Function UTF8_To_VbUnicode(ByVal bytes() As Byte) As String
        Return System.Text.Encoding.UTF8.GetString(bytes)
    End Function

End Class
