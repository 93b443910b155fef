<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionDialog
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.checkBoxBlankOnly = New BrinoNix.CheckBoxEx()
        Me.radioButtonPropertyNameAsCsvKey = New BrinoNix.RadioButtonEx()
        Me.radioButtonFileNameAndConfigAsCsvKey = New BrinoNix.RadioButtonEx()
        Me.radioButtonFileNameAsCsvKey = New BrinoNix.RadioButtonEx()
        Me.comboBoxCsvKeyPropertyName = New System.Windows.Forms.ComboBox()
        Me.Label5 = New BrinoNix.LabelEx()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New BrinoNix.LabelEx()
        Me.checkBoxExceptSamePart = New BrinoNix.CheckBoxEx()
        Me.checkBoxExceptInvisible = New BrinoNix.CheckBoxEx()
        Me.checkBoxExceptNotInBOM = New BrinoNix.CheckBoxEx()
        Me.checkBoxExceptEnvelope = New BrinoNix.CheckBoxEx()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.buttonReloadDisplayProperty = New BrinoNix.ButtonEx()
        Me.checkBoxEditable = New BrinoNix.CheckBoxEx()
        Me.buttonListDown = New BrinoNix.ButtonEx()
        Me.buttonNewPropertyCsv = New BrinoNix.ButtonEx()
        Me.buttonListUp = New BrinoNix.ButtonEx()
        Me.ComboBoxNewPropertyType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New BrinoNix.LabelEx()
        Me.radioButtonUserAndConfigProperty = New BrinoNix.RadioButtonEx()
        Me.comboBoxNewPropertyFieldName = New System.Windows.Forms.ComboBox()
        Me.checkBoxAddPropertyToSelection = New BrinoNix.CheckBoxEx()
        Me.textBoxNewPropertyCsvName = New System.Windows.Forms.TextBox()
        Me.Label4 = New BrinoNix.LabelEx()
        Me.Label1 = New BrinoNix.LabelEx()
        Me.radioButtonSpecificProperty = New BrinoNix.RadioButtonEx()
        Me.radioButtonConfigProperty = New BrinoNix.RadioButtonEx()
        Me.radioButtonUserProperty = New BrinoNix.RadioButtonEx()
        Me.ListViewSpecificProperty = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.buttonAddDisplayProperty = New BrinoNix.ButtonEx()
        Me.buttonDeleteDisplayPropertyRow = New BrinoNix.ButtonEx()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.checkBoxShowValue = New BrinoNix.CheckBoxEx()
        Me.checkBoxShowConfigName = New BrinoNix.CheckBoxEx()
        Me.checkBoxShowFolderName = New BrinoNix.CheckBoxEx()
        Me.checkBoxShowFileName = New BrinoNix.CheckBoxEx()
        Me.checkBoxShowLevel = New BrinoNix.CheckBoxEx()
        Me.buttonCancel = New BrinoNix.ButtonEx()
        Me.buttonOK = New BrinoNix.ButtonEx()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.checkBoxBlankOnly)
        Me.GroupBox4.Controls.Add(Me.radioButtonPropertyNameAsCsvKey)
        Me.GroupBox4.Controls.Add(Me.radioButtonFileNameAndConfigAsCsvKey)
        Me.GroupBox4.Controls.Add(Me.radioButtonFileNameAsCsvKey)
        Me.GroupBox4.Controls.Add(Me.comboBoxCsvKeyPropertyName)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(697, 11)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(233, 213)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "CSV読込"
        '
        'checkBoxBlankOnly
        '
        Me.checkBoxBlankOnly.AutoSize = True
        Me.checkBoxBlankOnly.Checked = True
        Me.checkBoxBlankOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBoxBlankOnly.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxBlankOnly.Location = New System.Drawing.Point(15, 174)
        Me.checkBoxBlankOnly.Name = "checkBoxBlankOnly"
        Me.checkBoxBlankOnly.Size = New System.Drawing.Size(174, 21)
        Me.checkBoxBlankOnly.TabIndex = 5
        Me.checkBoxBlankOnly.Text = "空白のプロパティ値のみ更新"
        Me.checkBoxBlankOnly.UseVisualStyleBackColor = True
        '
        'radioButtonPropertyNameAsCsvKey
        '
        Me.radioButtonPropertyNameAsCsvKey.AutoSize = True
        Me.radioButtonPropertyNameAsCsvKey.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.radioButtonPropertyNameAsCsvKey.Location = New System.Drawing.Point(15, 106)
        Me.radioButtonPropertyNameAsCsvKey.Name = "radioButtonPropertyNameAsCsvKey"
        Me.radioButtonPropertyNameAsCsvKey.Size = New System.Drawing.Size(113, 21)
        Me.radioButtonPropertyNameAsCsvKey.TabIndex = 3
        Me.radioButtonPropertyNameAsCsvKey.Text = "プロパティ項目名"
        Me.radioButtonPropertyNameAsCsvKey.UseVisualStyleBackColor = True
        '
        'radioButtonFileNameAndConfigAsCsvKey
        '
        Me.radioButtonFileNameAndConfigAsCsvKey.AutoSize = True
        Me.radioButtonFileNameAndConfigAsCsvKey.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.radioButtonFileNameAndConfigAsCsvKey.Location = New System.Drawing.Point(15, 79)
        Me.radioButtonFileNameAndConfigAsCsvKey.Name = "radioButtonFileNameAndConfigAsCsvKey"
        Me.radioButtonFileNameAndConfigAsCsvKey.Size = New System.Drawing.Size(185, 21)
        Me.radioButtonFileNameAndConfigAsCsvKey.TabIndex = 2
        Me.radioButtonFileNameAndConfigAsCsvKey.Text = "ファイル名+コンフィギュレーション"
        Me.radioButtonFileNameAndConfigAsCsvKey.UseVisualStyleBackColor = True
        '
        'radioButtonFileNameAsCsvKey
        '
        Me.radioButtonFileNameAsCsvKey.AutoSize = True
        Me.radioButtonFileNameAsCsvKey.Checked = True
        Me.radioButtonFileNameAsCsvKey.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.radioButtonFileNameAsCsvKey.Location = New System.Drawing.Point(15, 52)
        Me.radioButtonFileNameAsCsvKey.Name = "radioButtonFileNameAsCsvKey"
        Me.radioButtonFileNameAsCsvKey.Size = New System.Drawing.Size(76, 21)
        Me.radioButtonFileNameAsCsvKey.TabIndex = 1
        Me.radioButtonFileNameAsCsvKey.TabStop = True
        Me.radioButtonFileNameAsCsvKey.Text = "ファイル名"
        Me.radioButtonFileNameAsCsvKey.UseVisualStyleBackColor = True
        '
        'comboBoxCsvKeyPropertyName
        '
        Me.comboBoxCsvKeyPropertyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxCsvKeyPropertyName.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.comboBoxCsvKeyPropertyName.FormattingEnabled = True
        Me.comboBoxCsvKeyPropertyName.Items.AddRange(New Object() {"部品番号", "製品名", "材質", "色"})
        Me.comboBoxCsvKeyPropertyName.Location = New System.Drawing.Point(15, 133)
        Me.comboBoxCsvKeyPropertyName.Name = "comboBoxCsvKeyPropertyName"
        Me.comboBoxCsvKeyPropertyName.Size = New System.Drawing.Size(200, 25)
        Me.comboBoxCsvKeyPropertyName.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 29)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(126, 17)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "読み込み時のキー項目"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.checkBoxExceptSamePart)
        Me.GroupBox3.Controls.Add(Me.checkBoxExceptInvisible)
        Me.GroupBox3.Controls.Add(Me.checkBoxExceptNotInBOM)
        Me.GroupBox3.Controls.Add(Me.checkBoxExceptEnvelope)
        Me.GroupBox3.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(9, 185)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(211, 231)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "除外する部品"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(31, 52)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 17)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "同じ部品"
        '
        'checkBoxExceptSamePart
        '
        Me.checkBoxExceptSamePart.AutoSize = True
        Me.checkBoxExceptSamePart.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxExceptSamePart.Location = New System.Drawing.Point(15, 28)
        Me.checkBoxExceptSamePart.Name = "checkBoxExceptSamePart"
        Me.checkBoxExceptSamePart.Size = New System.Drawing.Size(184, 21)
        Me.checkBoxExceptSamePart.TabIndex = 0
        Me.checkBoxExceptSamePart.Text = "ファイルとコンフィギュレーションが"
        Me.checkBoxExceptSamePart.UseVisualStyleBackColor = True
        '
        'checkBoxExceptInvisible
        '
        Me.checkBoxExceptInvisible.AutoSize = True
        Me.checkBoxExceptInvisible.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxExceptInvisible.Location = New System.Drawing.Point(15, 75)
        Me.checkBoxExceptInvisible.Name = "checkBoxExceptInvisible"
        Me.checkBoxExceptInvisible.Size = New System.Drawing.Size(103, 21)
        Me.checkBoxExceptInvisible.TabIndex = 1
        Me.checkBoxExceptInvisible.Text = "非表示の部品"
        Me.checkBoxExceptInvisible.UseVisualStyleBackColor = True
        '
        'checkBoxExceptNotInBOM
        '
        Me.checkBoxExceptNotInBOM.AutoSize = True
        Me.checkBoxExceptNotInBOM.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxExceptNotInBOM.Location = New System.Drawing.Point(15, 102)
        Me.checkBoxExceptNotInBOM.Name = "checkBoxExceptNotInBOM"
        Me.checkBoxExceptNotInBOM.Size = New System.Drawing.Size(169, 21)
        Me.checkBoxExceptNotInBOM.TabIndex = 2
        Me.checkBoxExceptNotInBOM.Text = "部品表から除外された部品"
        Me.checkBoxExceptNotInBOM.UseVisualStyleBackColor = True
        '
        'checkBoxExceptEnvelope
        '
        Me.checkBoxExceptEnvelope.AutoSize = True
        Me.checkBoxExceptEnvelope.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxExceptEnvelope.Location = New System.Drawing.Point(15, 130)
        Me.checkBoxExceptEnvelope.Name = "checkBoxExceptEnvelope"
        Me.checkBoxExceptEnvelope.Size = New System.Drawing.Size(111, 21)
        Me.checkBoxExceptEnvelope.TabIndex = 3
        Me.checkBoxExceptEnvelope.Text = "エンベロープ部品"
        Me.checkBoxExceptEnvelope.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.buttonReloadDisplayProperty)
        Me.GroupBox1.Controls.Add(Me.checkBoxEditable)
        Me.GroupBox1.Controls.Add(Me.buttonListDown)
        Me.GroupBox1.Controls.Add(Me.buttonNewPropertyCsv)
        Me.GroupBox1.Controls.Add(Me.buttonListUp)
        Me.GroupBox1.Controls.Add(Me.ComboBoxNewPropertyType)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.radioButtonUserAndConfigProperty)
        Me.GroupBox1.Controls.Add(Me.comboBoxNewPropertyFieldName)
        Me.GroupBox1.Controls.Add(Me.checkBoxAddPropertyToSelection)
        Me.GroupBox1.Controls.Add(Me.textBoxNewPropertyCsvName)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.radioButtonSpecificProperty)
        Me.GroupBox1.Controls.Add(Me.radioButtonConfigProperty)
        Me.GroupBox1.Controls.Add(Me.radioButtonUserProperty)
        Me.GroupBox1.Controls.Add(Me.ListViewSpecificProperty)
        Me.GroupBox1.Controls.Add(Me.buttonAddDisplayProperty)
        Me.GroupBox1.Controls.Add(Me.buttonDeleteDisplayPropertyRow)
        Me.GroupBox1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(226, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(465, 404)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "表示するプロパティ"
        '
        'buttonReloadDisplayProperty
        '
        Me.buttonReloadDisplayProperty.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.buttonReloadDisplayProperty.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonReloadDisplayProperty.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.buttonReloadDisplayProperty.Location = New System.Drawing.Point(350, 331)
        Me.buttonReloadDisplayProperty.Name = "buttonReloadDisplayProperty"
        Me.buttonReloadDisplayProperty.Size = New System.Drawing.Size(104, 30)
        Me.buttonReloadDisplayProperty.TabIndex = 14
        Me.buttonReloadDisplayProperty.Text = "更新"
        Me.buttonReloadDisplayProperty.UseVisualStyleBackColor = True
        '
        'checkBoxEditable
        '
        Me.checkBoxEditable.AutoSize = True
        Me.checkBoxEditable.Checked = True
        Me.checkBoxEditable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBoxEditable.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxEditable.Location = New System.Drawing.Point(299, 266)
        Me.checkBoxEditable.Name = "checkBoxEditable"
        Me.checkBoxEditable.Size = New System.Drawing.Size(79, 21)
        Me.checkBoxEditable.TabIndex = 8
        Me.checkBoxEditable.Text = "編集可能"
        Me.checkBoxEditable.UseVisualStyleBackColor = True
        '
        'buttonListDown
        '
        Me.buttonListDown.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.buttonListDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonListDown.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.buttonListDown.Location = New System.Drawing.Point(420, 205)
        Me.buttonListDown.Name = "buttonListDown"
        Me.buttonListDown.Size = New System.Drawing.Size(34, 30)
        Me.buttonListDown.TabIndex = 6
        Me.buttonListDown.Text = "▼"
        Me.buttonListDown.UseVisualStyleBackColor = True
        '
        'buttonNewPropertyCsv
        '
        Me.buttonNewPropertyCsv.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.buttonNewPropertyCsv.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonNewPropertyCsv.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.buttonNewPropertyCsv.Location = New System.Drawing.Point(289, 326)
        Me.buttonNewPropertyCsv.Name = "buttonNewPropertyCsv"
        Me.buttonNewPropertyCsv.Size = New System.Drawing.Size(28, 23)
        Me.buttonNewPropertyCsv.TabIndex = 11
        Me.buttonNewPropertyCsv.Text = "..."
        Me.buttonNewPropertyCsv.UseVisualStyleBackColor = True
        '
        'buttonListUp
        '
        Me.buttonListUp.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.buttonListUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonListUp.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.buttonListUp.Location = New System.Drawing.Point(420, 169)
        Me.buttonListUp.Name = "buttonListUp"
        Me.buttonListUp.Size = New System.Drawing.Size(34, 30)
        Me.buttonListUp.TabIndex = 5
        Me.buttonListUp.Text = "▲"
        Me.buttonListUp.UseVisualStyleBackColor = True
        '
        'ComboBoxNewPropertyType
        '
        Me.ComboBoxNewPropertyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxNewPropertyType.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBoxNewPropertyType.FormattingEnabled = True
        Me.ComboBoxNewPropertyType.Items.AddRange(New Object() {"ユーザ定義", "コンフィギュレーション"})
        Me.ComboBoxNewPropertyType.Location = New System.Drawing.Point(88, 295)
        Me.ComboBoxNewPropertyType.Name = "ComboBoxNewPropertyType"
        Me.ComboBoxNewPropertyType.Size = New System.Drawing.Size(195, 25)
        Me.ComboBoxNewPropertyType.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 298)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 17)
        Me.Label3.TabIndex = 97
        Me.Label3.Text = "種類"
        '
        'radioButtonUserAndConfigProperty
        '
        Me.radioButtonUserAndConfigProperty.AutoSize = True
        Me.radioButtonUserAndConfigProperty.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.radioButtonUserAndConfigProperty.Location = New System.Drawing.Point(21, 83)
        Me.radioButtonUserAndConfigProperty.Name = "radioButtonUserAndConfigProperty"
        Me.radioButtonUserAndConfigProperty.Size = New System.Drawing.Size(282, 21)
        Me.radioButtonUserAndConfigProperty.TabIndex = 2
        Me.radioButtonUserAndConfigProperty.Text = "すべてのユーザ定義とコンフィギュレーションプロパティ"
        Me.radioButtonUserAndConfigProperty.UseVisualStyleBackColor = True
        '
        'comboBoxNewPropertyFieldName
        '
        Me.comboBoxNewPropertyFieldName.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.comboBoxNewPropertyFieldName.FormattingEnabled = True
        Me.comboBoxNewPropertyFieldName.Location = New System.Drawing.Point(88, 264)
        Me.comboBoxNewPropertyFieldName.Name = "comboBoxNewPropertyFieldName"
        Me.comboBoxNewPropertyFieldName.Size = New System.Drawing.Size(195, 25)
        Me.comboBoxNewPropertyFieldName.TabIndex = 7
        '
        'checkBoxAddPropertyToSelection
        '
        Me.checkBoxAddPropertyToSelection.AutoSize = True
        Me.checkBoxAddPropertyToSelection.Checked = True
        Me.checkBoxAddPropertyToSelection.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBoxAddPropertyToSelection.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxAddPropertyToSelection.Location = New System.Drawing.Point(86, 357)
        Me.checkBoxAddPropertyToSelection.Name = "checkBoxAddPropertyToSelection"
        Me.checkBoxAddPropertyToSelection.Size = New System.Drawing.Size(217, 21)
        Me.checkBoxAddPropertyToSelection.TabIndex = 12
        Me.checkBoxAddPropertyToSelection.Text = "既存のプロパティ値を選択肢に加える"
        Me.checkBoxAddPropertyToSelection.UseVisualStyleBackColor = True
        '
        'textBoxNewPropertyCsvName
        '
        Me.textBoxNewPropertyCsvName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.textBoxNewPropertyCsvName.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.textBoxNewPropertyCsvName.Location = New System.Drawing.Point(88, 326)
        Me.textBoxNewPropertyCsvName.Name = "textBoxNewPropertyCsvName"
        Me.textBoxNewPropertyCsvName.Size = New System.Drawing.Size(195, 25)
        Me.textBoxNewPropertyCsvName.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 328)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 17)
        Me.Label4.TabIndex = 93
        Me.Label4.Text = "リスト用CSV"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 267)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 17)
        Me.Label1.TabIndex = 87
        Me.Label1.Text = "プロパティ名"
        '
        'radioButtonSpecificProperty
        '
        Me.radioButtonSpecificProperty.AutoSize = True
        Me.radioButtonSpecificProperty.Checked = True
        Me.radioButtonSpecificProperty.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.radioButtonSpecificProperty.Location = New System.Drawing.Point(21, 110)
        Me.radioButtonSpecificProperty.Name = "radioButtonSpecificProperty"
        Me.radioButtonSpecificProperty.Size = New System.Drawing.Size(111, 21)
        Me.radioButtonSpecificProperty.TabIndex = 3
        Me.radioButtonSpecificProperty.TabStop = True
        Me.radioButtonSpecificProperty.Text = "指定のプロパティ"
        Me.radioButtonSpecificProperty.UseVisualStyleBackColor = True
        '
        'radioButtonConfigProperty
        '
        Me.radioButtonConfigProperty.AutoSize = True
        Me.radioButtonConfigProperty.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.radioButtonConfigProperty.Location = New System.Drawing.Point(21, 56)
        Me.radioButtonConfigProperty.Name = "radioButtonConfigProperty"
        Me.radioButtonConfigProperty.Size = New System.Drawing.Size(217, 21)
        Me.radioButtonConfigProperty.TabIndex = 1
        Me.radioButtonConfigProperty.Text = "すべてのコンフィギュレーションプロパティ"
        Me.radioButtonConfigProperty.UseVisualStyleBackColor = True
        '
        'radioButtonUserProperty
        '
        Me.radioButtonUserProperty.AutoSize = True
        Me.radioButtonUserProperty.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.radioButtonUserProperty.Location = New System.Drawing.Point(21, 29)
        Me.radioButtonUserProperty.Name = "radioButtonUserProperty"
        Me.radioButtonUserProperty.Size = New System.Drawing.Size(173, 21)
        Me.radioButtonUserProperty.TabIndex = 0
        Me.radioButtonUserProperty.Text = "すべてのユーザ定義プロパティ"
        Me.radioButtonUserProperty.UseVisualStyleBackColor = True
        '
        'ListViewSpecificProperty
        '
        Me.ListViewSpecificProperty.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader2})
        Me.ListViewSpecificProperty.FullRowSelect = True
        Me.ListViewSpecificProperty.HideSelection = False
        Me.ListViewSpecificProperty.Location = New System.Drawing.Point(10, 139)
        Me.ListViewSpecificProperty.Name = "ListViewSpecificProperty"
        Me.ListViewSpecificProperty.Size = New System.Drawing.Size(404, 120)
        Me.ListViewSpecificProperty.TabIndex = 4
        Me.ListViewSpecificProperty.UseCompatibleStateImageBehavior = False
        Me.ListViewSpecificProperty.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "プロパティ名"
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "種類"
        Me.ColumnHeader3.Width = 120
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "リスト用CSV"
        Me.ColumnHeader4.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "編集"
        Me.ColumnHeader2.Width = 50
        '
        'buttonAddDisplayProperty
        '
        Me.buttonAddDisplayProperty.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.buttonAddDisplayProperty.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonAddDisplayProperty.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.buttonAddDisplayProperty.Location = New System.Drawing.Point(350, 295)
        Me.buttonAddDisplayProperty.Name = "buttonAddDisplayProperty"
        Me.buttonAddDisplayProperty.Size = New System.Drawing.Size(104, 30)
        Me.buttonAddDisplayProperty.TabIndex = 13
        Me.buttonAddDisplayProperty.Text = "追加"
        Me.buttonAddDisplayProperty.UseVisualStyleBackColor = True
        '
        'buttonDeleteDisplayPropertyRow
        '
        Me.buttonDeleteDisplayPropertyRow.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.buttonDeleteDisplayPropertyRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonDeleteDisplayPropertyRow.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.buttonDeleteDisplayPropertyRow.Location = New System.Drawing.Point(350, 367)
        Me.buttonDeleteDisplayPropertyRow.Name = "buttonDeleteDisplayPropertyRow"
        Me.buttonDeleteDisplayPropertyRow.Size = New System.Drawing.Size(104, 30)
        Me.buttonDeleteDisplayPropertyRow.TabIndex = 15
        Me.buttonDeleteDisplayPropertyRow.Text = "選択行を削除"
        Me.buttonDeleteDisplayPropertyRow.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.checkBoxShowValue)
        Me.GroupBox2.Controls.Add(Me.checkBoxShowConfigName)
        Me.GroupBox2.Controls.Add(Me.checkBoxShowFolderName)
        Me.GroupBox2.Controls.Add(Me.checkBoxShowFileName)
        Me.GroupBox2.Controls.Add(Me.checkBoxShowLevel)
        Me.GroupBox2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(9, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(211, 167)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "表示する情報"
        '
        'checkBoxShowValue
        '
        Me.checkBoxShowValue.AutoSize = True
        Me.checkBoxShowValue.Checked = True
        Me.checkBoxShowValue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBoxShowValue.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxShowValue.Location = New System.Drawing.Point(15, 136)
        Me.checkBoxShowValue.Name = "checkBoxShowValue"
        Me.checkBoxShowValue.Size = New System.Drawing.Size(66, 21)
        Me.checkBoxShowValue.TabIndex = 4
        Me.checkBoxShowValue.Text = "評価値"
        Me.checkBoxShowValue.UseVisualStyleBackColor = True
        '
        'checkBoxShowConfigName
        '
        Me.checkBoxShowConfigName.AutoSize = True
        Me.checkBoxShowConfigName.Checked = True
        Me.checkBoxShowConfigName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBoxShowConfigName.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxShowConfigName.Location = New System.Drawing.Point(15, 109)
        Me.checkBoxShowConfigName.Name = "checkBoxShowConfigName"
        Me.checkBoxShowConfigName.Size = New System.Drawing.Size(140, 21)
        Me.checkBoxShowConfigName.TabIndex = 3
        Me.checkBoxShowConfigName.Text = "コンフィギュレーション名"
        Me.checkBoxShowConfigName.UseVisualStyleBackColor = True
        '
        'checkBoxShowFolderName
        '
        Me.checkBoxShowFolderName.AutoSize = True
        Me.checkBoxShowFolderName.Checked = True
        Me.checkBoxShowFolderName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBoxShowFolderName.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxShowFolderName.Location = New System.Drawing.Point(15, 82)
        Me.checkBoxShowFolderName.Name = "checkBoxShowFolderName"
        Me.checkBoxShowFolderName.Size = New System.Drawing.Size(66, 21)
        Me.checkBoxShowFolderName.TabIndex = 2
        Me.checkBoxShowFolderName.Text = "フォルダ"
        Me.checkBoxShowFolderName.UseVisualStyleBackColor = True
        '
        'checkBoxShowFileName
        '
        Me.checkBoxShowFileName.AutoSize = True
        Me.checkBoxShowFileName.Checked = True
        Me.checkBoxShowFileName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBoxShowFileName.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxShowFileName.Location = New System.Drawing.Point(15, 55)
        Me.checkBoxShowFileName.Name = "checkBoxShowFileName"
        Me.checkBoxShowFileName.Size = New System.Drawing.Size(77, 21)
        Me.checkBoxShowFileName.TabIndex = 1
        Me.checkBoxShowFileName.Text = "ファイル名"
        Me.checkBoxShowFileName.UseVisualStyleBackColor = True
        '
        'checkBoxShowLevel
        '
        Me.checkBoxShowLevel.AutoSize = True
        Me.checkBoxShowLevel.Checked = True
        Me.checkBoxShowLevel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBoxShowLevel.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.checkBoxShowLevel.Location = New System.Drawing.Point(15, 28)
        Me.checkBoxShowLevel.Name = "checkBoxShowLevel"
        Me.checkBoxShowLevel.Size = New System.Drawing.Size(132, 21)
        Me.checkBoxShowLevel.TabIndex = 0
        Me.checkBoxShowLevel.Text = "アセンブリ内のレベル"
        Me.checkBoxShowLevel.UseVisualStyleBackColor = True
        '
        'buttonCancel
        '
        Me.buttonCancel.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.buttonCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonCancel.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.buttonCancel.Location = New System.Drawing.Point(850, 386)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(80, 30)
        Me.buttonCancel.TabIndex = 11
        Me.buttonCancel.Text = "キャンセル"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'buttonOK
        '
        Me.buttonOK.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.buttonOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonOK.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.buttonOK.Location = New System.Drawing.Point(764, 386)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(80, 30)
        Me.buttonOK.TabIndex = 10
        Me.buttonOK.Text = "OK"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'OptionDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(939, 426)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OptionDialog"
        Me.ShowIcon = False
        Me.Text = "プロパティ編集登録ツール - 設定"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents comboBoxCsvKeyPropertyName As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxNewPropertyType As System.Windows.Forms.ComboBox
    Friend WithEvents comboBoxNewPropertyFieldName As System.Windows.Forms.ComboBox
    Friend WithEvents textBoxNewPropertyCsvName As System.Windows.Forms.TextBox
    Friend WithEvents ListViewSpecificProperty As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents checkBoxBlankOnly As CheckBoxEx
    Friend WithEvents radioButtonPropertyNameAsCsvKey As RadioButtonEx
    Friend WithEvents radioButtonFileNameAndConfigAsCsvKey As RadioButtonEx
    Friend WithEvents radioButtonFileNameAsCsvKey As RadioButtonEx
    Friend WithEvents Label5 As LabelEx
    Friend WithEvents Label6 As LabelEx
    Friend WithEvents checkBoxExceptSamePart As CheckBoxEx
    Friend WithEvents checkBoxExceptInvisible As CheckBoxEx
    Friend WithEvents checkBoxExceptNotInBOM As CheckBoxEx
    Friend WithEvents checkBoxExceptEnvelope As CheckBoxEx
    Friend WithEvents buttonReloadDisplayProperty As ButtonEx
    Friend WithEvents checkBoxEditable As CheckBoxEx
    Friend WithEvents buttonListDown As ButtonEx
    Friend WithEvents buttonNewPropertyCsv As ButtonEx
    Friend WithEvents buttonListUp As ButtonEx
    Friend WithEvents Label3 As LabelEx
    Friend WithEvents radioButtonUserAndConfigProperty As RadioButtonEx
    Friend WithEvents checkBoxAddPropertyToSelection As CheckBoxEx
    Friend WithEvents Label4 As LabelEx
    Friend WithEvents Label1 As LabelEx
    Friend WithEvents radioButtonSpecificProperty As RadioButtonEx
    Friend WithEvents radioButtonConfigProperty As RadioButtonEx
    Friend WithEvents radioButtonUserProperty As RadioButtonEx
    Friend WithEvents buttonAddDisplayProperty As ButtonEx
    Friend WithEvents buttonDeleteDisplayPropertyRow As ButtonEx
    Friend WithEvents checkBoxShowValue As CheckBoxEx
    Friend WithEvents checkBoxShowConfigName As CheckBoxEx
    Friend WithEvents checkBoxShowFolderName As CheckBoxEx
    Friend WithEvents checkBoxShowFileName As CheckBoxEx
    Friend WithEvents checkBoxShowLevel As CheckBoxEx
    Friend WithEvents buttonCancel As ButtonEx
    Friend WithEvents buttonOK As ButtonEx
End Class
