<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTextDiff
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTextDiff))
        Me.dgvCOMP = New System.Windows.Forms.DataGridView
        Me.clmUPD = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmOLD_NO = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmOLD = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmNEW = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmNEW_NO = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.tmrInit = New System.Windows.Forms.Timer(Me.components)
        Me.txtFpathNEW = New System.Windows.Forms.TextBox
        Me.txtFpathOLD = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkDiffNomi = New System.Windows.Forms.CheckBox
        Me.btnSaiteki = New System.Windows.Forms.Button
        CType(Me.dgvCOMP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvCOMP
        '
        Me.dgvCOMP.AllowUserToAddRows = False
        Me.dgvCOMP.AllowUserToDeleteRows = False
        Me.dgvCOMP.AllowUserToResizeRows = False
        Me.dgvCOMP.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvCOMP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCOMP.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmUPD, Me.clmOLD_NO, Me.clmOLD, Me.clmNEW, Me.clmNEW_NO})
        Me.dgvCOMP.Location = New System.Drawing.Point(12, 60)
        Me.dgvCOMP.Name = "dgvCOMP"
        Me.dgvCOMP.ReadOnly = True
        Me.dgvCOMP.RowHeadersVisible = False
        Me.dgvCOMP.RowTemplate.Height = 21
        Me.dgvCOMP.Size = New System.Drawing.Size(992, 632)
        Me.dgvCOMP.StandardTab = True
        Me.dgvCOMP.TabIndex = 0
        '
        'clmUPD
        '
        Me.clmUPD.HeaderText = "区分"
        Me.clmUPD.Name = "clmUPD"
        Me.clmUPD.ReadOnly = True
        Me.clmUPD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmUPD.Width = 55
        '
        'clmOLD_NO
        '
        Me.clmOLD_NO.HeaderText = "No."
        Me.clmOLD_NO.Name = "clmOLD_NO"
        Me.clmOLD_NO.ReadOnly = True
        Me.clmOLD_NO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmOLD_NO.Width = 45
        '
        'clmOLD
        '
        Me.clmOLD.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmOLD.HeaderText = "(旧側)ＷＥＢページ"
        Me.clmOLD.Name = "clmOLD"
        Me.clmOLD.ReadOnly = True
        Me.clmOLD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'clmNEW
        '
        Me.clmNEW.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmNEW.HeaderText = "(新側)ＷＥＢページ"
        Me.clmNEW.Name = "clmNEW"
        Me.clmNEW.ReadOnly = True
        Me.clmNEW.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'clmNEW_NO
        '
        Me.clmNEW_NO.HeaderText = "No."
        Me.clmNEW_NO.Name = "clmNEW_NO"
        Me.clmNEW_NO.ReadOnly = True
        Me.clmNEW_NO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmNEW_NO.Width = 45
        '
        'tmrInit
        '
        Me.tmrInit.Interval = 500
        '
        'txtFpathNEW
        '
        Me.txtFpathNEW.Location = New System.Drawing.Point(131, 34)
        Me.txtFpathNEW.Name = "txtFpathNEW"
        Me.txtFpathNEW.ReadOnly = True
        Me.txtFpathNEW.Size = New System.Drawing.Size(729, 19)
        Me.txtFpathNEW.TabIndex = 1
        Me.txtFpathNEW.TabStop = False
        '
        'txtFpathOLD
        '
        Me.txtFpathOLD.Location = New System.Drawing.Point(131, 12)
        Me.txtFpathOLD.Name = "txtFpathOLD"
        Me.txtFpathOLD.ReadOnly = True
        Me.txtFpathOLD.Size = New System.Drawing.Size(729, 19)
        Me.txtFpathOLD.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 12)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "(新側)ＷＥＢページ"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "(旧側)ＷＥＢページ"
        '
        'chkDiffNomi
        '
        Me.chkDiffNomi.AutoSize = True
        Me.chkDiffNomi.Location = New System.Drawing.Point(866, 14)
        Me.chkDiffNomi.Name = "chkDiffNomi"
        Me.chkDiffNomi.Size = New System.Drawing.Size(138, 16)
        Me.chkDiffNomi.TabIndex = 1
        Me.chkDiffNomi.Text = "差分URLのみ一覧表示"
        Me.chkDiffNomi.UseVisualStyleBackColor = True
        '
        'btnSaiteki
        '
        Me.btnSaiteki.Location = New System.Drawing.Point(866, 33)
        Me.btnSaiteki.Name = "btnSaiteki"
        Me.btnSaiteki.Size = New System.Drawing.Size(138, 21)
        Me.btnSaiteki.TabIndex = 2
        Me.btnSaiteki.Text = "差分最適化"
        Me.btnSaiteki.UseVisualStyleBackColor = True
        '
        'frmTextDiff
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1016, 704)
        Me.Controls.Add(Me.btnSaiteki)
        Me.Controls.Add(Me.chkDiffNomi)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtFpathOLD)
        Me.Controls.Add(Me.txtFpathNEW)
        Me.Controls.Add(Me.dgvCOMP)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTextDiff"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.dgvCOMP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvCOMP As System.Windows.Forms.DataGridView
    Friend WithEvents tmrInit As System.Windows.Forms.Timer
    Friend WithEvents txtFpathNEW As System.Windows.Forms.TextBox
    Friend WithEvents txtFpathOLD As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkDiffNomi As System.Windows.Forms.CheckBox
    Friend WithEvents clmUPD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmOLD_NO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmOLD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmNEW As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmNEW_NO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnSaiteki As System.Windows.Forms.Button
End Class
