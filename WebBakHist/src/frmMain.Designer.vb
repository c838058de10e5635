<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPathOLD = New System.Windows.Forms.TextBox
        Me.txtPathNEW = New System.Windows.Forms.TextBox
        Me.btnComp = New System.Windows.Forms.Button
        Me.btnTextDiff = New System.Windows.Forms.Button
        Me.btnViewDiff = New System.Windows.Forms.Button
        Me.dgvLIST = New System.Windows.Forms.DataGridView
        Me.clmUPD = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmFIL = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgvLIST, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 12)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "(旧側)バックアップ"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 12)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "(新側)バックアップ"
        '
        'txtPathOLD
        '
        Me.txtPathOLD.Location = New System.Drawing.Point(131, 12)
        Me.txtPathOLD.Name = "txtPathOLD"
        Me.txtPathOLD.Size = New System.Drawing.Size(729, 19)
        Me.txtPathOLD.TabIndex = 0
        '
        'txtPathNEW
        '
        Me.txtPathNEW.Location = New System.Drawing.Point(131, 34)
        Me.txtPathNEW.Name = "txtPathNEW"
        Me.txtPathNEW.Size = New System.Drawing.Size(729, 19)
        Me.txtPathNEW.TabIndex = 1
        '
        'btnComp
        '
        Me.btnComp.Location = New System.Drawing.Point(866, 11)
        Me.btnComp.Name = "btnComp"
        Me.btnComp.Size = New System.Drawing.Size(138, 21)
        Me.btnComp.TabIndex = 2
        Me.btnComp.Text = "フォルダ比較"
        Me.btnComp.UseVisualStyleBackColor = True
        '
        'btnTextDiff
        '
        Me.btnTextDiff.Location = New System.Drawing.Point(722, 60)
        Me.btnTextDiff.Name = "btnTextDiff"
        Me.btnTextDiff.Size = New System.Drawing.Size(138, 21)
        Me.btnTextDiff.TabIndex = 3
        Me.btnTextDiff.Text = "テキスト比較"
        Me.btnTextDiff.UseVisualStyleBackColor = True
        '
        'btnViewDiff
        '
        Me.btnViewDiff.Location = New System.Drawing.Point(866, 60)
        Me.btnViewDiff.Name = "btnViewDiff"
        Me.btnViewDiff.Size = New System.Drawing.Size(138, 21)
        Me.btnViewDiff.TabIndex = 4
        Me.btnViewDiff.Text = "ページ比較"
        Me.btnViewDiff.UseVisualStyleBackColor = True
        '
        'dgvLIST
        '
        Me.dgvLIST.AllowUserToAddRows = False
        Me.dgvLIST.AllowUserToDeleteRows = False
        Me.dgvLIST.AllowUserToResizeRows = False
        Me.dgvLIST.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLIST.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLIST.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmUPD, Me.clmFIL})
        Me.dgvLIST.Location = New System.Drawing.Point(12, 87)
        Me.dgvLIST.MultiSelect = False
        Me.dgvLIST.Name = "dgvLIST"
        Me.dgvLIST.ReadOnly = True
        Me.dgvLIST.RowHeadersVisible = False
        Me.dgvLIST.RowTemplate.Height = 21
        Me.dgvLIST.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLIST.Size = New System.Drawing.Size(992, 605)
        Me.dgvLIST.TabIndex = 5
        '
        'clmUPD
        '
        Me.clmUPD.HeaderText = "区分"
        Me.clmUPD.Name = "clmUPD"
        Me.clmUPD.ReadOnly = True
        Me.clmUPD.Width = 55
        '
        'clmFIL
        '
        Me.clmFIL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmFIL.HeaderText = "ファイル"
        Me.clmFIL.Name = "clmFIL"
        Me.clmFIL.ReadOnly = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1016, 704)
        Me.Controls.Add(Me.dgvLIST)
        Me.Controls.Add(Me.btnViewDiff)
        Me.Controls.Add(Me.btnTextDiff)
        Me.Controls.Add(Me.btnComp)
        Me.Controls.Add(Me.txtPathNEW)
        Me.Controls.Add(Me.txtPathOLD)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.dgvLIST, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPathOLD As System.Windows.Forms.TextBox
    Friend WithEvents txtPathNEW As System.Windows.Forms.TextBox
    Friend WithEvents btnComp As System.Windows.Forms.Button
    Friend WithEvents btnTextDiff As System.Windows.Forms.Button
    Friend WithEvents btnViewDiff As System.Windows.Forms.Button
    Friend WithEvents dgvLIST As System.Windows.Forms.DataGridView
    Friend WithEvents clmUPD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmFIL As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
