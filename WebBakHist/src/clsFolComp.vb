' Builds sorted file listings of a folder tree and merges two such listings into a change report.
' GetFList walks a folder with the recursive GetFList_Sub, sorts the full paths, and returns each
' file's path relative to the start folder, followed by two empty tab-separated fields.
' FolderCompare walks two such lists in step, like a merge, and tags each name as added, deleted,
' changed or unchanged. Only names present on both sides are opened, through FileCompare and
' FileRead_Bin, which compare whole file contents byte by byte. Both lists must be ordered the way
' FolderCompare compares names.
Option Explicit On

Imports System.IO

Public Class clsFolComp

    Public Shared Function GetFList(ByVal pt As String) As String()
        Dim rtLs() As String
        Dim ptLen As Integer
        Dim fLs() As String = New String() {}

        rtLs = New String() {}
        ' Only the drive or root has to exist; a path that is neither a file nor a folder gives an
        ' empty result instead of an error.
        If System.IO.Directory.Exists(System.IO.Path.GetPathRoot(pt)) Then
            If System.IO.File.Exists(pt) Then
                ReDim Preserve fLs(0)
                fLs(0) = pt
                ' A file's name is given relative to its own folder.
                pt = System.IO.Path.GetDirectoryName(pt)
            ElseIf System.IO.Directory.Exists(pt) Then
                ReDim Preserve fLs(0)
                fLs(0) = pt
                ' The start entry gets a trailing backslash, so the output loop treats it as a
                ' folder and skips it.
                ptLen = fLs(0).Length
                If fLs(0).Substring(ptLen - 1) <> "\" Then
                    fLs(0) = fLs(0) & "\"
                End If
                GetFList_Sub(pt, fLs)
                ' Sorting the full paths gives the order FolderCompare expects; folder entries are
                ' sorted in too but dropped below.
                Array.Sort(fLs)
            End If
        Else
            Throw New Exception("Drive Not Found(" & System.IO.Path.GetPathRoot(pt) & ")")
        End If

        Dim field1, field2 As String
        Dim fl As String
        For i As Integer = 0 To UBound(fLs)
            fl = fLs(i)
            ptLen = fLs(i).Length
            ' Entries ending in a backslash are folders and produce no output line.
            If fLs(i).Substring(ptLen - 1) <> "\" Then
                field1 = ""
                field2 = ""
                ReDim Preserve rtLs(UBound(rtLs) + 1)
                fl = fl.Substring(pt.TrimEnd("\"c, "/"c).Length + 1)
                rtLs(UBound(rtLs)) = fl & vbTab & field1 & vbTab & field2
            End If
        Next i
        GetFList = rtLs
    End Function

    ''' <summary>
    ''' Appends to ls, depth first, each file of pt, then each subfolder marked with a trailing
    ''' backslash and followed by that subfolder's own contents, which are gathered into a fresh
    ''' array.
    ''' </summary>
    Private Shared Sub GetFList_Sub(ByVal pt As String, ByRef ls() As String)
        Dim di As New DirectoryInfo(pt)
        Dim ls1() As String
        Dim fis() As FileInfo = di.GetFiles
        For i As Integer = 0 To UBound(fis)
            ReDim Preserve ls(UBound(ls) + 1)
            ls(UBound(ls)) = fis(i).FullName
        Next i
        Dim dis() As DirectoryInfo = di.GetDirectories
        For i As Integer = 0 To UBound(dis)
            ReDim Preserve ls(UBound(ls) + 1)
            ls(UBound(ls)) = dis(i).FullName & "\"
            ls1 = New String() {}
            GetFList_Sub(dis(i).FullName, ls1)
            For i2 As Integer = 0 To UBound(ls1)
                ReDim Preserve ls(UBound(ls) + 1)
                ls(UBound(ls)) = ls1(i2)
            Next i2
        Next i
    End Sub

    ''' <summary>
    ''' Output lines hold status, name, both first fields and both second fields, separated by tabs;
    ''' status is ADD, DEL, UPD, or empty when unchanged. Each pass advances one or both positions,
    ''' so the loop ends once both lists are used up.
    ''' </summary>
    Public Shared Function FolderCompare(ByVal pt1 As String, ByVal ls1() As String, ByVal pt2 As String, ByVal ls2() As String) As String()
        Dim ret() As String
        Dim p1, p2 As Long
        Dim f1, f2 As String()
        Dim n1, f1_j, f2_j, f1_h, f2_h As String
        Dim msg As String
        Dim msgAdd, msgDel, msgUpd As String
        Dim mode As Integer

        If pt1.Length > 0 Then
            ' A trailing backslash lets the folder and a name be joined into a path; an empty
            ' folder leaves names to resolve against the current directory.
            pt1 = pt1.TrimEnd("\"c) & "\"
        End If
        If pt2.Length > 0 Then
            pt2 = pt2.TrimEnd("\"c) & "\"
        End If

        ret = New String() {}
        p1 = 0
        p2 = 0
        Do While True
            f1 = New String() {"", "", ""}
            f2 = New String() {"", "", ""}
            mode = 0
            If p1 >= ls1.Length Then
                If p2 >= ls2.Length Then
                    Exit Do
                Else
                    ' The two extra tabs guarantee at least three parts, so a bare name still has
                    ' empty fields at indexes 1 and 2.
                    f2 = Split(ls2(p2) & vbTab & vbTab, vbTab)
                    mode = 1
                End If
            ElseIf p2 >= ls2.Length Then
                If p1 >= ls1.Length Then
                    Exit Do
                Else
                    f1 = Split(ls1(p1) & vbTab & vbTab, vbTab)
                    mode = 2
                End If
            Else
                f1 = Split(ls1(p1) & vbTab & vbTab, vbTab)
                f2 = Split(ls2(p2) & vbTab & vbTab, vbTab)
                ' Names are compared lower-cased, and the smaller one is missing from the other
                ' list; ls1 {a.txt, c.txt} and ls2 {b.txt, c.txt} give DEL a.txt, then ADD b.txt,
                ' then c.txt is compared by content.
                If String.Compare(f1(0).ToLower, f2(0).ToLower) > 0 Then
                    mode = 1
                ElseIf String.Compare(f1(0).ToLower, f2(0).ToLower) < 0 Then
                    mode = 2
                Else
                    If mode = 0 Then
                        ' Only names found on both sides are read, each joined to its own folder
                        ' in its own spelling.
                        If FileCompare(pt1 & f1(0), pt2 & f2(0)) = False Then
                            mode = 3
                        End If
                    End If
                End If
            End If

            n1 = f1(0)
            f1_j = f1(1)
            f2_j = f2(1)
            f1_h = f1(2)
            f2_h = f2(2)

            If mode = 0 Then    '正常
                msg = n1 & vbTab & f1_j & vbTab & f2_j & vbTab & f1_h & vbTab & f2_h
                ReDim Preserve ret(UBound(ret) + 1)
                ret(UBound(ret)) = vbTab & msg
                p1 += 1
                p2 += 1
            ElseIf mode = 1 Then    '追加
                ' For additions the name comes from the second list, because f1 is still blank.
                n1 = f2(0)
                msgAdd = n1 & vbTab & vbTab & f2_j & vbTab & vbTab & f2_h
                ReDim Preserve ret(UBound(ret) + 1)
                ret(UBound(ret)) = "ADD" & vbTab & msgAdd
                p2 += 1
            ElseIf mode = 2 Then    '削除
                msgDel = n1 & vbTab & f1_j & vbTab & vbTab & f1_h & vbTab
                ReDim Preserve ret(UBound(ret) + 1)
                ret(UBound(ret)) = "DEL" & vbTab & msgDel
                p1 += 1
            ElseIf mode = 3 Then    '更新
                msgUpd = n1 & vbTab & f1_j & vbTab & f2_j & vbTab & f1_h & vbTab & f2_h
                ReDim Preserve ret(UBound(ret) + 1)
                ret(UBound(ret)) = "UPD" & vbTab & msgUpd
                p1 += 1
                p2 += 1
            End If
        Loop
        FolderCompare = ret
    End Function

    Private Shared Function FileCompare(ByVal f1 As String, ByVal f2 As String) As Boolean
        Dim b1() As Byte = FileRead_Bin(f1)
        Dim b2() As Byte = FileRead_Bin(f2)
        ' Files of different lengths are reported as different without any byte being compared.
        If b1.Length <> b2.Length Then
            Return False
        End If
        For i As Integer = 0 To UBound(b1)
            If b1(i) <> b2(i) Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Shared Function FileRead_Bin(ByVal f1 As String) As Byte()
        Dim strm As IO.Stream = IO.File.Open(f1, IO.FileMode.Open, IO.FileAccess.Read)
        Dim binaryReader1 As New IO.BinaryReader(strm)
        ' Length minus one is the upper bound, so an empty file gives an empty array; a length
        ' beyond the Integer range makes CInt throw OverflowException.
        Dim tmpBin() As Byte = New Byte(CInt(strm.Length - 1)) {}
        binaryReader1.Read(tmpBin, 0, tmpBin.Length)
        binaryReader1.Close()
        strm.Close()
        Return tmpBin
    End Function

End Class
