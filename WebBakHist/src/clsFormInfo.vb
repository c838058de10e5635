Option Explicit On

''' <summary>
''' Each form's position, size and window state, kept under the form's name as XML in the Env
''' folder beside Env.xml. Where nothing is saved yet, the defaults show a form's whole designer
''' layout.
''' </summary>
Public Class clsFormInfo
    Private Const FLD_SETTINGS As String = "Env"

    Public Sub ReadFromSize(ByVal name As String, ByRef left As Integer, ByRef top As Integer, _
            ByRef width As Integer, ByRef height As Integer, ByRef state As FormWindowState)
        Dim fields As New clsFormInfoF
        Dim filOPath As String = AppDomain.CurrentDomain.BaseDirectory & FLD_SETTINGS & "\" & name & ".xml"
        If System.IO.File.Exists(filOPath) Then
            Dim sr As New System.IO.StreamReader(filOPath, System.Text.Encoding.Default)
            Try
                Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsFormInfoF))
                fields = CType(serializer.Deserialize(sr), clsFormInfoF)
            Finally
                sr.Close()
            End Try
        ElseIf Application.OpenForms(name) IsNot Nothing Then
            ' 保存がなければ開いているフォームのデザイナ上の位置と大きさのまま
            Dim frm As Form = Application.OpenForms(name)
            fields.Left = frm.Left
            fields.Top = frm.Top
            fields.Width = frm.Width
            fields.Height = frm.Height
        End If
        left = fields.Left
        top = fields.Top
        width = fields.Width
        height = fields.Height
        state = fields.State
    End Sub

    Public Sub SaveFromSize(ByVal name As String, ByVal left As Integer, ByVal top As Integer, _
            ByVal width As Integer, ByVal height As Integer, ByVal state As FormWindowState)
        Dim returnPath As String = AppDomain.CurrentDomain.BaseDirectory
        If System.IO.Directory.Exists(returnPath & FLD_SETTINGS) = False Then
            Call System.IO.Directory.CreateDirectory(returnPath & FLD_SETTINGS)
        End If
        Dim fields As New clsFormInfoF
        fields.Left = left
        fields.Top = top
        fields.Width = width
        fields.Height = height
        fields.State = state
        Dim sw As New System.IO.StreamWriter(returnPath & FLD_SETTINGS & "\" & name & ".xml", False, System.Text.Encoding.Default)
        Try
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsFormInfoF))
            serializer.Serialize(sw, fields)
        Finally
            sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The defaults, for a form that is not open, hold the designers' client area of 1016 x 704
    ''' with the window's frame.
    ''' </summary>
    Public Class clsFormInfoF
        Public Left As Integer = 0
        Public Top As Integer = 0
        Public Width As Integer = 1040
        Public Height As Integer = 750
        Public State As FormWindowState = FormWindowState.Normal
    End Class
End Class
