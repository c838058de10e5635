<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real forms in process. Each test gets a fresh instance: the constructor deletes the
''' Env folder and resets clsEnv.Fields to defaults, then creates empty old and new folders. Dispose
''' closes every open form and deletes the temporary tree.
''' </summary>
Public Class ProgramTests
    Implements IDisposable

    Private ReadOnly baseDir As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' A new GUID per instance keeps each test's folders apart.
    ''' </summary>
    Private ReadOnly tmp As String = Path.Combine(Path.GetTempPath(), "wbh" & Guid.NewGuid().ToString("N"))
    Private ReadOnly oldDir As String = Path.Combine(tmp, "old")
    Private ReadOnly newDir As String = Path.Combine(tmp, "new")

    Public Sub New()
        If Directory.Exists(baseDir & "Env") Then Directory.Delete(baseDir & "Env", True)
        clsEnv.Fields = New clsEnv.clsEnvF
        Directory.CreateDirectory(oldDir)
        Directory.CreateDirectory(newDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToArray takes a snapshot, because closing a form removes it from OpenForms during the
        ' loop.
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            frm.Close()
        Next
        Directory.Delete(tmp, True)
    End Sub

    ''' <summary>
    ''' Keeps the message loop running for the given time, polling every 10 ms, so that events
    ''' queued by shown forms get processed.
    ''' </summary>
    Private Shared Sub Pump(ByVal ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Shared Sub Save(ByVal dir As String, ByVal name As String, ByVal data() As Byte)
        Dim p As String = Path.Combine(dir, name)
        ' Creates any subfolder a name contains, such as "sub" in sub\keep.txt.
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllBytes(p, data)
    End Sub

    Private Function OpenMain() As frmMain
        Dim frm As New frmMain
        frm.Show()
        ' The old path ends in a separator and the new one does not, so both inputs pass through
        ' FolderPath in every test.
        frm.txtPathOLD.Text = oldDir & Path.DirectorySeparatorChar
        frm.txtPathNEW.Text = newDir
        frm.btnComp.PerformClick()
        Return frm
    End Function

    ' 一覧で選んだファイルを開き、そのフォームを返す
    Private Function OpenDiff(Of T As Form)(ByVal name As String) As T
        Dim main As frmMain = OpenMain()
        ' Making a cell of the matching row current gives btnDiff_Click its CurrentRow. First
        ' throws if the list lacks that name.
        main.dgvLIST.CurrentCell = main.dgvLIST.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("clmFIL").Value) = name).Cells(0)
        If GetType(T) Is GetType(frmViewDiff) Then main.btnViewDiff.PerformClick() Else main.btnTextDiff.PerformClick()
        Pump(800)
        ' Single also asserts that exactly one form of that type is open.
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    Private Shared Function Rows(ByVal frm As frmTextDiff) As String()
        ' Joins the first three cells by position (mark, old number, old line) and the new side by
        ' column name with "|". An example is "UPD|2|<p>古い行</p>|2|<p>新しい行</p>".
        Return frm.dgvCOMP.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", _
            r.Cells.Cast(Of DataGridViewCell)().Take(3).Concat({r.Cells("clmNEW_NO"), r.Cells("clmNEW")}).Select(Function(c) CStr(c.Value)))).ToArray()
    End Function

    Private Shared Function Visible(ByVal frm As frmTextDiff) As Boolean()
        Return frm.dgvCOMP.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Visible).ToArray()
    End Function

    <Fact>
    Public Sub Start_OpensMainWindowAndCreatesEnvXml()
        ' テストホストのBaseDirectoryは末尾に区切りがないので、exe側のパスはPath.Combineで作る
        Dim logFile As String = Path.Combine(baseDir, "Log", "Trace.log")
        If Directory.Exists(Path.Combine(baseDir, "Env")) Then Directory.Delete(Path.Combine(baseDir, "Env"), True)
        File.Delete(logFile)
        ' Runs the built executable as a separate process, so startup is tested outside this host.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(baseDir, "WebBakHist.exe") & """")
        psi.UseShellExecute = False
        Using p As Process = Process.Start(psi)
            Dim until As Date = Now.AddSeconds(30)
            Dim log As String = ""
            ' The log was deleted above, so only this run's START line can end the wait, or 30
            ' seconds pass.
            Do While Now < until AndAlso Not log.Contains("WebBakHist.frmMain-----START-----")
                Threading.Thread.Sleep(200)
                If File.Exists(logFile) Then log = File.ReadAllText(logFile)
            Loop
            Threading.Thread.Sleep(500)
            ' Checked before Kill, so a process that started and then crashed fails the test.
            Dim alive As Boolean = Not p.HasExited
            If alive Then p.Kill()
            Assert.Contains("WebBakHist.frmMain-----START-----", log)
            Assert.True(alive)
        End Using
        Assert.True(File.Exists(Path.Combine(baseDir, "Env", "Env.xml")))
    End Sub

    <Fact>
    Public Sub Env_IsWrittenWhenMissingAndReadBack()
        clsEnv.initialize()
        Assert.True(File.Exists(baseDir & "Env" & Path.DirectorySeparatorChar & "Env.xml"))
        clsEnv.Fields.DiffNomi2 = False
        clsEnv.serialize()
        ' A new clsEnvF holds the default, so a False after initialize can only come from Env.xml.
        clsEnv.Fields = New clsEnv.clsEnvF
        clsEnv.initialize()
        Assert.False(clsEnv.Fields.DiffNomi2)
    End Sub

    <Fact>
    Public Sub Compare_ListsEachFileWithItsStatus()
        For Each d As String In {oldDir, newDir}
            Save(d, "same.txt", {65})
            Save(d, Path.Combine("sub", "keep.txt"), {66})
        Next
        Save(oldDir, "upd.txt", {1})
        Save(newDir, "upd.txt", {2})
        Save(oldDir, "del.txt", {3})
        Save(newDir, Path.Combine("sub", "add.txt"), {4})
        Dim frm As frmMain = OpenMain()
        Dim list = frm.dgvLIST.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value) & ":" & CStr(r.Cells(1).Value))
        ' Rows come sorted by relative path, so the sub entries fall between same.txt and upd.txt.
        ' Equal files have an empty mark.
        Assert.Equal({"DEL:del.txt", ":same.txt", "ADD:" & Path.Combine("sub", "add.txt"), ":" & Path.Combine("sub", "keep.txt"), "UPD:upd.txt"}, list)
        ' 末尾に区切りのあるフォルダ、ファイルそのもの
        Assert.Equal(clsFolComp.GetFList(oldDir), clsFolComp.GetFList(oldDir & Path.DirectorySeparatorChar))
        ' A path to a single file yields one entry: its name followed by two empty tab fields.
        Assert.Equal({"upd.txt" & vbTab & vbTab}, clsFolComp.GetFList(Path.Combine(oldDir, "upd.txt")))
    End Sub

    <Fact>
    Public Sub TextDiff_ShowsNumberedMarkedRowsOfJapanesePages()
        Save(oldDir, "p.html", Encoding.GetEncoding("shift_jis").GetBytes("<p>日本語</p>" & vbCrLf & "<p>古い行</p>" & vbCrLf & "end" & vbCrLf))
        ' The new file differs in encoding and line ending. Equal rows therefore show that both
        ' sides are decoded and split alike.
        Save(newDir, "p.html", Encoding.GetEncoding("euc-jp").GetBytes("<p>日本語</p>" & vbLf & "<p>新しい行</p>" & vbLf & "end" & vbLf & "added" & vbLf))
        Dim frm As frmTextDiff = OpenDiff(Of frmTextDiff)("p.html")
        Assert.Equal({"|1|<p>日本語</p>|1|<p>日本語</p>", "UPD|2|<p>古い行</p>|2|<p>新しい行</p>", "|3|end|3|end", "ADD|||4|added"}, Rows(frm))
        Assert.Equal(Color.FromArgb(187, 255, 255), frm.dgvCOMP.Rows(1).Cells(0).Style.BackColor)
        Assert.Equal(Color.FromArgb(255, 187, 187), frm.dgvCOMP.Rows(3).Cells(0).Style.BackColor)

        ' 差分のみ表示: 既定はオン、切り替えはEnv.xmlに残る
        Assert.Equal({False, True, False, True}, Visible(frm))
        frm.chkDiffNomi.Checked = False
        Assert.Equal({True, True, True, True}, Visible(frm))
        clsEnv.Fields = New clsEnv.clsEnvF
        clsEnv.initialize()
        Assert.False(clsEnv.Fields.DiffNomi2)
        frm.chkDiffNomi.Checked = True
        Assert.Equal({False, True, False, True}, Visible(frm))
    End Sub

    <Fact>
    Public Sub TextDiff_ShowsBinaryFilesAsHexLinesComparedByPosition()
        Dim b1() As Byte = Enumerable.Range(0, 100).Select(Function(n) CByte(n)).ToArray()
        Dim b2() As Byte = Enumerable.Range(0, 110).Select(Function(n) CByte(n)).ToArray()
        b2(40) = 255
        Save(oldDir, "a.bin", b1)
        Save(newDir, "a.bin", b2)
        Dim frm As frmTextDiff = OpenDiff(Of frmTextDiff)("a.bin")
        Dim r() As String = Rows(frm)
        Assert.Equal(4, r.Length)
        Assert.Equal("|1|000102030405060708090A0B0C0D0E0F101112131415161718191A1B1C1D1E1F|1|000102030405060708090A0B0C0D0E0F101112131415161718191A1B1C1D1E1F", r(0))
        Assert.StartsWith("UPD|2|", r(1))
        Assert.StartsWith("|3|", r(2))
        Assert.Equal("UPD|4|60616263|4|606162636465666768696A6B6C6D", r(3))
        frm.chkDiffNomi.Checked = False
        ' Toggling the filter off and on again must hide the equal rows once more.
        frm.chkDiffNomi.Checked = True
        Assert.Equal({False, True, False, True}, Visible(frm))
    End Sub

    <Fact>
    Public Sub Optimize_KeepsTheListWithFewestMarks()
        Save(oldDir, "s.txt", Encoding.ASCII.GetBytes("a\nx\n}\ny\nb\nold\n".Replace("\n", vbLf)))
        Save(newDir, "s.txt", Encoding.ASCII.GetBytes("a\nnew0\np\n}\nq\nb\n".Replace("\n", vbLf)))
        Dim frm As frmTextDiff = OpenDiff(Of frmTextDiff)("s.txt")
        Assert.Equal(5, frm.DiffCnt(Marks(frm)))
        frm.btnSaiteki.PerformClick()
        Assert.Equal(4, frm.DiffCnt(Marks(frm)))
        Assert.Contains("|3|}|4|}", Rows(frm))
    End Sub

    Private Shared Function Marks(ByVal frm As frmTextDiff) As String(,)
        ' Shaped like NonDiff's result: index 0 of the first dimension holds the marks, and slot 0
        ' of the second is left for the header.
        Dim m(4, frm.dgvCOMP.Rows.Count) As String
        For i As Integer = 1 To frm.dgvCOMP.Rows.Count
            m(0, i) = CStr(frm.dgvCOMP.Rows(i - 1).Cells(0).Value)
        Next
        Return m
    End Function

    <Fact>
    Public Sub ViewDiff_OpensForTheSelectedFileAndShowsBothPaths()
        Save(oldDir, "v.html", {60})
        Save(newDir, "v.html", {62})
        Dim frm As frmViewDiff = OpenDiff(Of frmViewDiff)("v.html")
        ' oldDir was typed with a trailing separator, yet the path joins with exactly one "\".
        Assert.Equal(oldDir & "\v.html", frm.txtFpathOLD.Text)
        Assert.Equal(newDir & "\v.html", frm.txtFpathNEW.Text)
    End Sub

    <Fact>
    Public Sub FormPosition_IsRestoredOnNextOpening()
        Dim frm As New frmViewDiff
        frm.Show()
        ' 保存がなければデザイナのレイアウト全体が見える
        Assert.True(frm.ClientRectangle.Contains(frm.WebNEW.Bounds))
        Assert.True(frm.ClientRectangle.Contains(frm.txtFpathNEW.Bounds))
        frm.SetBounds(30, 40, 700, 500)
        frm.Close()
        frm = New frmViewDiff
        frm.Show()
        ' Bounds set before closing are expected back on the next opening of the same form name.
        Assert.Equal(New Rectangle(30, 40, 700, 500), frm.Bounds)
    End Sub
End Class
