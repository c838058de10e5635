Option Explicit On

''' <summary>
''' The program's own title: every form's title and the caption of its error boxes.
''' </summary>
Public Class clsMain
    Public Const ProgTitle As String = "WebBakHist"
End Class

Public Module modMain
    Private Const FLD_LOG As String = "Log"
    Private Const FIL_LOG As String = "Trace.log"

    ''' <summary>
    ''' Appends a time-stamped line, and the exception where one is given, to Log\Trace.log beside
    ''' the executable.
    ''' </summary>
    Public Sub WriteTraceLog(ByVal msg As String, ByVal ex As Exception)
        Dim returnPath As String = AppDomain.CurrentDomain.BaseDirectory
        If System.IO.Directory.Exists(returnPath & FLD_LOG) = False Then
            Call System.IO.Directory.CreateDirectory(returnPath & FLD_LOG)
        End If
        Dim line As String = Now.ToString("yyyy/MM/dd HH:mm:ss.fff") & vbTab & msg
        If ex IsNot Nothing Then
            line = line & vbTab & ex.ToString()
        End If
        System.IO.File.AppendAllText(returnPath & FLD_LOG & "\" & FIL_LOG, line & vbCrLf, System.Text.Encoding.Default)
    End Sub
End Module
