<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form はコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DataGridViewMain = New System.Windows.Forms.DataGridView()
        Me.CheckBoxDeletePropertyWhenRefresh = New BrinoNix.CheckBoxEx()
        Me.ButtonClose = New BrinoNix.ButtonEx()
        Me.ButtonRefresh = New BrinoNix.ButtonEx()
        Me.ButtonLoadCSV = New BrinoNix.ButtonEx()
        Me.ButtonExportAsCSV = New BrinoNix.ButtonEx()
        Me.ButtonSettings = New BrinoNix.ButtonEx()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridViewMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewMain
        '
        Me.DataGridViewMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewMain.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column11, Me.Column8, Me.Column13, Me.Column9, Me.Column12, Me.Column10, Me.Column14})
        Me.DataGridViewMain.Location = New System.Drawing.Point(12, 12)
        Me.DataGridViewMain.Name = "DataGridViewMain"
        Me.DataGridViewMain.RowHeadersVisible = False
        Me.DataGridViewMain.RowTemplate.Height = 21
        Me.DataGridViewMain.Size = New System.Drawing.Size(896, 349)
        Me.DataGridViewMain.TabIndex = 7
        '
        'CheckBoxDeletePropertyWhenRefresh
        '
        Me.CheckBoxDeletePropertyWhenRefresh.AutoSize = True
        Me.CheckBoxDeletePropertyWhenRefresh.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBoxDeletePropertyWhenRefresh.Location = New System.Drawing.Point(407, 373)
        Me.CheckBoxDeletePropertyWhenRefresh.Name = "CheckBoxDeletePropertyWhenRefresh"
        Me.CheckBoxDeletePropertyWhenRefresh.Size = New System.Drawing.Size(289, 21)
        Me.CheckBoxDeletePropertyWhenRefresh.TabIndex = 11
        Me.CheckBoxDeletePropertyWhenRefresh.Text = "プロパティ更新時に既存のプロパティを全て削除する"
        Me.CheckBoxDeletePropertyWhenRefresh.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        Me.ButtonClose.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.ButtonClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonClose.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonClose.Location = New System.Drawing.Point(808, 367)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(100, 30)
        Me.ButtonClose.TabIndex = 13
        Me.ButtonClose.Text = "閉じる"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'ButtonRefresh
        '
        Me.ButtonRefresh.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.ButtonRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRefresh.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonRefresh.Location = New System.Drawing.Point(702, 367)
        Me.ButtonRefresh.Name = "ButtonRefresh"
        Me.ButtonRefresh.Size = New System.Drawing.Size(100, 30)
        Me.ButtonRefresh.TabIndex = 12
        Me.ButtonRefresh.Text = "プロパティ更新"
        Me.ButtonRefresh.UseVisualStyleBackColor = True
        '
        'ButtonLoadCSV
        '
        Me.ButtonLoadCSV.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.ButtonLoadCSV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonLoadCSV.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonLoadCSV.Location = New System.Drawing.Point(270, 367)
        Me.ButtonLoadCSV.Name = "ButtonLoadCSV"
        Me.ButtonLoadCSV.Size = New System.Drawing.Size(100, 30)
        Me.ButtonLoadCSV.TabIndex = 10
        Me.ButtonLoadCSV.Text = "CSV読込"
        Me.ButtonLoadCSV.UseVisualStyleBackColor = True
        '
        'ButtonExportAsCSV
        '
        Me.ButtonExportAsCSV.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.ButtonExportAsCSV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonExportAsCSV.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonExportAsCSV.Location = New System.Drawing.Point(164, 367)
        Me.ButtonExportAsCSV.Name = "ButtonExportAsCSV"
        Me.ButtonExportAsCSV.Size = New System.Drawing.Size(100, 30)
        Me.ButtonExportAsCSV.TabIndex = 9
        Me.ButtonExportAsCSV.Text = "CSV出力"
        Me.ButtonExportAsCSV.UseVisualStyleBackColor = True
        '
        'ButtonSettings
        '
        Me.ButtonSettings.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.ButtonSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSettings.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSettings.Location = New System.Drawing.Point(12, 367)
        Me.ButtonSettings.Name = "ButtonSettings"
        Me.ButtonSettings.Size = New System.Drawing.Size(100, 30)
        Me.ButtonSettings.TabIndex = 8
        Me.ButtonSettings.Text = "設定"
        Me.ButtonSettings.UseVisualStyleBackColor = True
        '
        'Column1
        '
        Me.Column1.HeaderText = ""
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 32
        '
        'Column2
        '
        Me.Column2.HeaderText = "No"
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 40
        '
        'Column3
        '
        Me.Column3.HeaderText = "レベル"
        Me.Column3.Name = "Column3"
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 64
        '
        'Column4
        '
        Me.Column4.HeaderText = "ファイル名"
        Me.Column4.Name = "Column4"
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column5
        '
        Me.Column5.HeaderText = "フォルダ"
        Me.Column5.Name = "Column5"
        Me.Column5.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column6
        '
        Me.Column6.HeaderText = "コンフィギュレーション"
        Me.Column6.Name = "Column6"
        Me.Column6.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column7
        '
        Me.Column7.HeaderText = "部品番号(U)"
        Me.Column7.Name = "Column7"
        Me.Column7.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column11
        '
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column11.HeaderText = "⇒(評価値)"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column8
        '
        Me.Column8.HeaderText = "部品名(U)"
        Me.Column8.Name = "Column8"
        Me.Column8.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column13
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column13.HeaderText = "⇒(評価値)"
        Me.Column13.Name = "Column13"
        '
        'Column9
        '
        Me.Column9.HeaderText = "注記(C)"
        Me.Column9.Name = "Column9"
        Me.Column9.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column12
        '
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Column12.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column12.HeaderText = "⇒(評価値)"
        Me.Column12.Name = "Column12"
        '
        'Column10
        '
        Me.Column10.HeaderText = "数量(U)"
        Me.Column10.Name = "Column10"
        Me.Column10.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column14
        '
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Column14.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column14.HeaderText = "⇒(評価値)"
        Me.Column14.Name = "Column14"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(920, 409)
        Me.Controls.Add(Me.CheckBoxDeletePropertyWhenRefresh)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.ButtonRefresh)
        Me.Controls.Add(Me.ButtonLoadCSV)
        Me.Controls.Add(Me.ButtonExportAsCSV)
        Me.Controls.Add(Me.ButtonSettings)
        Me.Controls.Add(Me.DataGridViewMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.ShowIcon = False
        Me.Text = "プロパティ編集登録ツール"
        CType(Me.DataGridViewMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewMain As System.Windows.Forms.DataGridView
    Friend WithEvents CheckBoxDeletePropertyWhenRefresh As BrinoNix.CheckBoxEx
    Friend WithEvents ButtonClose As BrinoNix.ButtonEx
    Friend WithEvents ButtonRefresh As BrinoNix.ButtonEx
    Friend WithEvents ButtonLoadCSV As BrinoNix.ButtonEx
    Friend WithEvents ButtonExportAsCSV As BrinoNix.ButtonEx
    Friend WithEvents ButtonSettings As BrinoNix.ButtonEx
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
