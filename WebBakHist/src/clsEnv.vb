' Keeps the application's settings in one shared clsEnvF instance and stores them as XML in an Env
' folder under the application's base directory. initialize calls deserialize, which loads Fields
' from that file; when the file or its folder is missing it writes the current Fields out instead,
' creating both. After a successful load, a VersionDate below VersionDateOrg is raised to it and
' the file is rewritten. serialize creates the folder if needed and overwrites the whole file from
' Fields.
Option Explicit On
Option Strict On

Imports System.Xml.Serialization
Imports System.IO

Public Class clsEnv
    Private Const FLD_SETTINGS As String = "Env"
    Private Const FIL_SETTINGS As String = "Env.xml"
    ''' <summary>
    ''' Lowest VersionDate a loaded file may carry, and the default for new settings; it is compared
    ''' numerically after the stored string is converted with CDbl.
    ''' </summary>
    Private Const VersionDateOrg As Int64 = 20100323000001

    ''' <summary>
    ''' Shared by the whole program; deserialize replaces this instance, so a reference kept from
    ''' before a load still points at the old settings.
    ''' </summary>
    Public Shared Fields As New clsEnvF
    Public Shared ColFolderList As New Microsoft.VisualBasic.Collection

    Public Shared Sub initialize()
        deserialize()
    End Sub

    Public Shared Sub serialize()

        Dim returnPath As String = AppDomain.CurrentDomain.BaseDirectory
        Dim retMess As String
        ' The path is built by plain concatenation, so it relies on BaseDirectory ending with a
        ' separator.
        Dim filOPath As String = returnPath & FLD_SETTINGS & "\" & FIL_SETTINGS

        Try
            If System.IO.Directory.Exists(returnPath & FLD_SETTINGS) = False Then
                Call System.IO.Directory.CreateDirectory(returnPath & FLD_SETTINGS)
            End If

            ' False means overwrite rather than append; reading uses the same Encoding.Default, so
            ' the two stay consistent.
            Dim sw As New System.IO.StreamWriter(filOPath, False, System.Text.Encoding.Default)
            Try
                Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsEnvF))
                ' シリアル化し、XMLファイルに保存する
                serializer.Serialize(sw, Fields)
            Catch ex1 As Exception
                retMess = "環境設定ファイル(" & filOPath & ")の書き込みに失敗しました。"
                WriteTraceLog("Serialize Error:" & retMess, Nothing)
                WriteTraceLog("Serialize Error:" & ex1.Message, Nothing)
                ' The failure is logged and rethrown wrapped; the outer Catch then logs and wraps
                ' it again, so a caller finds the serializer error two levels down in
                ' InnerException.
                Throw New System.Exception(retMess, ex1)
            Finally
                'ファイルを閉じる
                sw.Close()
            End Try
        Catch ex As Exception
            retMess = "環境設定ファイル(" & filOPath & ")の書き込みに失敗しました。"
            WriteTraceLog("Serialize Error:" & retMess, Nothing)
            WriteTraceLog("Serialize Error:" & ex.Message, Nothing)
            Throw New System.Exception(retMess, ex)
        End Try

    End Sub

    Public Shared Sub deserialize()

        Dim returnPath As String = AppDomain.CurrentDomain.BaseDirectory
        Dim retMess As String
        Dim filOPath As String = returnPath & FLD_SETTINGS & "\" & FIL_SETTINGS

        Try
            ' A missing file or folder makes this constructor throw, and the FileNotFound and
            ' DirectoryNotFound handlers below turn that into writing a new file from the current
            ' Fields.
            Dim sr As New System.IO.StreamReader(filOPath, System.Text.Encoding.Default)

            Try
                Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsEnvF))
                'XMLファイルから読み込み、逆シリアル化する
                Fields = CType(serializer.Deserialize(sr), clsEnvF)
            Catch ex1 As Exception
                retMess = "環境設定ファイル(" & filOPath & ")の読み込みに失敗しました。"
                WriteTraceLog("Deserialize Error:" & retMess, Nothing)
                WriteTraceLog("Deserialize Error:" & ex1.Message, Nothing)
                Throw New System.Exception(retMess, ex1)
            Finally
                'ファイルを閉じる
                sr.Close()
            End Try
            ' A non-numeric VersionDate makes CDbl throw here, which falls to the last handler; a
            ' stored value of 1, for example, is below VersionDateOrg, so it is replaced and the
            ' file saved.
            If CDbl(Fields.VersionDate) < VersionDateOrg Then
                Fields.VersionDate = CStr(VersionDateOrg)
                Call clsEnv.serialize()
            End If
        Catch ex4 As System.IO.FileNotFoundException
            ' An exception thrown by serialize inside this handler is not caught by the sibling
            ' handlers and leaves deserialize.
            Call clsEnv.serialize()
            retMess = "環境設定ファイル(" & filOPath & ")を作成しました。"
            WriteTraceLog("Deserialize Info:" & retMess, Nothing)
        Catch ex3 As DirectoryNotFoundException
            Call clsEnv.serialize()
            retMess = "環境設定ファイル(" & filOPath & ")を作成しました。"
            WriteTraceLog("Deserialize Info:" & retMess, Nothing)
        Catch ex2 As Exception
            retMess = "環境設定ファイル(" & filOPath & ")の読み込みに失敗しました。"
            WriteTraceLog("Deserialize Error:" & retMess, Nothing)
            WriteTraceLog("Deserialize Error:" & ex2.Message, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Serialized field by field: each public field becomes an XML element, and the initializers
    ''' supply the values written when no file exists yet.
    ''' </summary>
    Public Class clsEnvF
        Public URL() As String = New String() {}
        Public HtmlNomi As Boolean = True

        Public DiffNomi As Boolean = True
        Public DiffNomi2 As Boolean = True

        Public UrlLevel As String = "100"
        Public DefaultIndex As String = "index.html"
        ''' <summary>
        ''' Each entry has three comma-separated parts in the form tag, attribute, category.
        ''' </summary>
        Public ChkUrTag() As String = New String() {"a,href,lnk", _
                                                    "form,action,lnk", _
                                                    "frame,src,lnk", _
                                                    "iframe,src,lnk", _
                                                    "img,src,img", _
                                                    "body,background,img", _
                                                    "table,background,img", _
                                                    "tr,background,img", _
                                                    "td,background,img", _
                                                    "script,src,etc", _
                                                    "link,href,etc"}

        Public JdgCgiExt() As String = New String() {"cgi", "pl", "php", "asp", "aspx", "jsp"}
        Public JdgQstMrk As Boolean = True
        Public ChkCnTyp() As String = New String() {"html", "css"}
        Public ChkCnTypCgi As Boolean = False

        Public LnkCnTyp() As String = New String() {"html", "pdf"}
        Public LnkCnTypCgi As Boolean = False

        Public ChkNoOut As Boolean = True
        Public ChkNoFil() As String = New String() {}
        Public SaveRelPath As Boolean = False

        Public WebThreadSlp As Double = 0.1
        Public WebThreadNum As Integer = 4
        Public WebTimeout As Integer = 15
        Public ProxyServer As String = ""

        Public VersionDate As String = CStr(VersionDateOrg)
    End Class

End Class
