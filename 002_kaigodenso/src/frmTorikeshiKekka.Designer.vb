<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTorikeshiKekka
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTorikeshiKekka))
        Me.dgvTorikeshiKekkaList = New System.Windows.Forms.DataGridView()
        Me.torikeshi_totatsu_bango = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.torikeshi_kekka_flg = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.torikeshi_kekka = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.file_name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.torikeshi_syutokubtn = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.sttsTorikeshiKekka = New System.Windows.Forms.StatusStrip()
        CType(Me.dgvTorikeshiKekkaList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvTorikeshiKekkaList
        '
        Me.dgvTorikeshiKekkaList.AllowUserToAddRows = False
        Me.dgvTorikeshiKekkaList.AllowUserToDeleteRows = False
        Me.dgvTorikeshiKekkaList.AllowUserToResizeColumns = False
        Me.dgvTorikeshiKekkaList.AllowUserToResizeRows = False
        Me.dgvTorikeshiKekkaList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTorikeshiKekkaList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.torikeshi_totatsu_bango, Me.torikeshi_kekka_flg, Me.torikeshi_kekka, Me.file_name, Me.torikeshi_syutokubtn})
        Me.dgvTorikeshiKekkaList.Location = New System.Drawing.Point(12, 50)
        Me.dgvTorikeshiKekkaList.Name = "dgvTorikeshiKekkaList"
        Me.dgvTorikeshiKekkaList.RowTemplate.Height = 21
        Me.dgvTorikeshiKekkaList.Size = New System.Drawing.Size(816, 195)
        Me.dgvTorikeshiKekkaList.TabIndex = 0
        '
        'torikeshi_totatsu_bango
        '
        Me.torikeshi_totatsu_bango.DataPropertyName = "torikeshi_totatsu_bango"
        Me.torikeshi_totatsu_bango.HeaderText = "取消到達番号"
        Me.torikeshi_totatsu_bango.Name = "torikeshi_totatsu_bango"
        Me.torikeshi_totatsu_bango.Width = 130
        '
        'torikeshi_kekka_flg
        '
        Me.torikeshi_kekka_flg.DataPropertyName = "torikeshi_kekka_flg"
        Me.torikeshi_kekka_flg.HeaderText = "署名送信取消結果フラグ"
        Me.torikeshi_kekka_flg.Name = "torikeshi_kekka_flg"
        Me.torikeshi_kekka_flg.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.torikeshi_kekka_flg.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'torikeshi_kekka
        '
        Me.torikeshi_kekka.DataPropertyName = "torikeshi_kekka"
        Me.torikeshi_kekka.HeaderText = "署名送信取消結果"
        Me.torikeshi_kekka.Name = "torikeshi_kekka"
        Me.torikeshi_kekka.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'file_name
        '
        Me.file_name.DataPropertyName = "file_name"
        Me.file_name.HeaderText = "署名送信取消結果ファイル名"
        Me.file_name.Name = "file_name"
        Me.file_name.Width = 300
        '
        'torikeshi_syutokubtn
        '
        Me.torikeshi_syutokubtn.HeaderText = "取得"
        Me.torikeshi_syutokubtn.Name = "torikeshi_syutokubtn"
        Me.torikeshi_syutokubtn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.torikeshi_syutokubtn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 12)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(120, 30)
        Me.Button2.TabIndex = 17
        Me.Button2.Text = "送信済み(スタブ)"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(708, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(120, 30)
        Me.btnClose.TabIndex = 18
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'sttsTorikeshiKekka
        '
        Me.sttsTorikeshiKekka.Location = New System.Drawing.Point(0, 247)
        Me.sttsTorikeshiKekka.Name = "sttsTorikeshiKekka"
        Me.sttsTorikeshiKekka.Size = New System.Drawing.Size(840, 22)
        Me.sttsTorikeshiKekka.TabIndex = 19
        Me.sttsTorikeshiKekka.Text = "StatusStrip1"
        '
        'frmTorikeshiKekka
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(840, 269)
        Me.Controls.Add(Me.sttsTorikeshiKekka)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.dgvTorikeshiKekkaList)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTorikeshiKekka"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "取消結果"
        CType(Me.dgvTorikeshiKekkaList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvTorikeshiKekkaList As DataGridView
    Friend WithEvents Button2 As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents torikeshi_totatsu_bango As DataGridViewTextBoxColumn
    Friend WithEvents torikeshi_kekka_flg As DataGridViewCheckBoxColumn
    Friend WithEvents torikeshi_kekka As DataGridViewTextBoxColumn
    Friend WithEvents file_name As DataGridViewTextBoxColumn
    Friend WithEvents torikeshi_syutokubtn As DataGridViewButtonColumn
    Friend WithEvents sttsTorikeshiKekka As StatusStrip
End Class
