<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewDiff
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewDiff))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtFpathOLD = New System.Windows.Forms.TextBox
        Me.txtFpathNEW = New System.Windows.Forms.TextBox
        Me.WebOLD = New System.Windows.Forms.WebBrowser
        Me.WebNEW = New System.Windows.Forms.WebBrowser
        Me.tmrInit = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 12)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "(旧側)ＷＥＢページ"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 359)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 12)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "(新側)ＷＥＢページ"
        '
        'txtFpathOLD
        '
        Me.txtFpathOLD.Location = New System.Drawing.Point(131, 12)
        Me.txtFpathOLD.Name = "txtFpathOLD"
        Me.txtFpathOLD.ReadOnly = True
        Me.txtFpathOLD.Size = New System.Drawing.Size(873, 19)
        Me.txtFpathOLD.TabIndex = 0
        '
        'txtFpathNEW
        '
        Me.txtFpathNEW.Location = New System.Drawing.Point(131, 356)
        Me.txtFpathNEW.Name = "txtFpathNEW"
        Me.txtFpathNEW.ReadOnly = True
        Me.txtFpathNEW.Size = New System.Drawing.Size(873, 19)
        Me.txtFpathNEW.TabIndex = 2
        '
        'WebOLD
        '
        Me.WebOLD.Location = New System.Drawing.Point(12, 37)
        Me.WebOLD.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebOLD.Name = "WebOLD"
        Me.WebOLD.Size = New System.Drawing.Size(992, 309)
        Me.WebOLD.TabIndex = 1
        '
        'WebNEW
        '
        Me.WebNEW.Location = New System.Drawing.Point(12, 381)
        Me.WebNEW.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebNEW.Name = "WebNEW"
        Me.WebNEW.Size = New System.Drawing.Size(992, 309)
        Me.WebNEW.TabIndex = 3
        '
        'tmrInit
        '
        Me.tmrInit.Interval = 500
        '
        'frmViewDiff
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1016, 704)
        Me.Controls.Add(Me.WebNEW)
        Me.Controls.Add(Me.WebOLD)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtFpathOLD)
        Me.Controls.Add(Me.txtFpathNEW)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewDiff"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmViewDiff"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFpathOLD As System.Windows.Forms.TextBox
    Friend WithEvents txtFpathNEW As System.Windows.Forms.TextBox
    Friend WithEvents WebOLD As System.Windows.Forms.WebBrowser
    Friend WithEvents WebNEW As System.Windows.Forms.WebBrowser
    Friend WithEvents tmrInit As System.Windows.Forms.Timer
  
End Class
