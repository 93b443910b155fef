' Edits the tool's display and CSV-reading options and its list of specific properties, then saves
' them to the INI file. The constructor fills two combo boxes: one with main-grid column headers,
' and one with custom property names taken from TopModel and every component in G_Comps. On Shown,
' the dialog copies the global settings into its controls and rebuilds the property list from
' G_DISPLAY_PROPERTY. OK copies the controls back into the same globals, rewrites strINIPath,
' refreshes MainForm and closes. Cancel closes without touching the globals or the file.
Imports SolidWorks.Interop.sldworks

Public Class OptionDialog
    ''' <summary>
    ''' Set only by the constructor. It is read for the grid's column headers and for the
    ''' RefreshDisplay call after OK.
    ''' </summary>
    Private _MainForm As MainForm

    Private ReadOnly Property MainForm As MainForm
        Get
            Return _MainForm
        End Get
    End Property

    Public Sub New(ByVal mainForm As MainForm)
        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _MainForm = mainForm

        Me.comboBoxCsvKeyPropertyName.Items.Clear()
        ' The first six grid columns and the "⇒(評価値)" column are never offered as a CSV key. Every
        ' later header is offered in grid order.
        For Each column As DataGridViewColumn In (From col As DataGridViewColumn In mainForm.DataGridViewMain.Columns.Cast(Of DataGridViewColumn)().ToList().Skip(6)
                                                  Where col.HeaderText <> "⇒(評価値)")
            Me.comboBoxCsvKeyPropertyName.Items.Add(column.HeaderText)
        Next

        ' A HashSet keeps each property name once, even when it appears at both document and
        ' configuration level or in several components.
        Dim [set] As New HashSet(Of String)
        ' The top model is read under its active configuration, while each component is read under
        ' the configuration it references.
        AddItemToHashSet([set], TopModel, TopModel.ConfigurationManager.ActiveConfiguration.Name)
        If G_Comps IsNot Nothing AndAlso G_Comps.Count > 0 Then
            For Each comp As SolidWorks.Interop.sldworks.Component2 In G_Comps
                AddItemToHashSet([set], comp.GetModelDoc2(), comp.ReferencedConfiguration)
            Next
        End If

        Me.comboBoxNewPropertyFieldName.Items.Clear()
        For Each fieldValue As String In [set]
            Me.comboBoxNewPropertyFieldName.Items.Add(fieldValue)
        Next
    End Sub

    ''' <summary>
    ''' Adds the names from two managers: the one opened with an empty configuration name, and the
    ''' one for configName. HashSet.Add ignores a name that is already present, so callers can pass
    ''' overlapping models freely.
    ''' </summary>
    Private Sub AddItemToHashSet(ByVal fieldItems As HashSet(Of String), ByVal model As ModelDoc2, ByVal configName As String)
        ' A component whose document is not loaded has no properties to offer.
        If model Is Nothing Then Exit Sub
        ' Custom properties
        Dim cusPrpMgr As CustomPropertyManager = model.Extension.CustomPropertyManager("")
        ' GetNames is called once for the Nothing test and again for the loop. A model with no
        ' properties at either level adds nothing.
        If cusPrpMgr.GetNames IsNot Nothing Then
            For Each item In cusPrpMgr.GetNames()
                fieldItems.Add(item)
            Next
        End If

        ' Configuration-specific properties
        cusPrpMgr = model.Extension.CustomPropertyManager(configName)
        If cusPrpMgr.GetNames IsNot Nothing Then
            For Each item In cusPrpMgr.GetNames()
                fieldItems.Add(item)
            Next
        End If
    End Sub

    Private Sub OptionDialog_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Each step here depends on the one before: the globals are updated first, then WriteToIniFile
    ''' saves them, and then RefreshDisplay redraws the main grid from them. G_INI_SYSTEM receives
    ''' the integers 1 or 0, while the other flags receive the strings "1" or "0", which is the form
    ''' OptionDialog_Shown compares against.
    ''' </summary>
    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
        G_INI_SYSTEM(0) = If(checkBoxShowLevel.Checked, 1, 0)
        G_INI_SYSTEM(1) = If(checkBoxShowFileName.Checked, 1, 0)
        G_INI_SYSTEM(2) = If(checkBoxShowFolderName.Checked, 1, 0)
        G_INI_SYSTEM(3) = If(checkBoxShowConfigName.Checked, 1, 0)
        G_INI_SYSTEM(4) = If(checkBoxShowValue.Checked, 1, 0)
        G_INI_SAMENAME = If(checkBoxExceptSamePart.Checked, "1", "0")
        G_INI_ENVELOPE = If(checkBoxExceptEnvelope.Checked, "1", "0")
        G_INI_BUHINHYO = If(checkBoxExceptNotInBOM.Checked, "1", "0")
        G_INI_HIDE = If(checkBoxExceptInvisible.Checked, "1", "0")
        ShouldAddExistingPropToSelection = If(checkBoxAddPropertyToSelection.Checked, "1", "0")
        InitializeCOMPATT()
        If (radioButtonSpecificProperty.Checked) Then
            G_INI_GETATT = "0"
            For Each item As ListViewItem In ListViewSpecificProperty.Items
                ' Grows the array by one slot per list row, so the rows end up after whatever
                ' InitializeCOMPATT has left in it.
                Dim nextVal As Integer = UBound(G_INI_COMPATT) + 1
                ReDim Preserve G_INI_COMPATT(nextVal)

                ' Builds the seven-field entry that OptionDialog_Shown later splits. For example,
                ' the user-defined property Material with CSV a.csv, marked editable, becomes
                ' "0,Material,Material,U,SW,a.csv,1". A type text containing "コンフィ" becomes C; any
                ' other text becomes U.
                G_INI_COMPATT(nextVal) = "0," & item.SubItems(0).Text & "," & item.SubItems(0).Text & "," & (If(item.SubItems(1).Text.Contains("コンフィ"), "C", "U")) & "," & "SW," & item.SubItems(2).Text & "," & If(item.SubItems(3).Text = "○", "1", "0")
            Next
            ' Only entries beyond the first FIXED_COLUMN_COUNT are copied into G_DISPLAY_PROPERTY.
            ' For example, two list rows appended after FIXED_COLUMN_COUNT fixed entries give
            ' lineNum 2, and both rows are copied. In the other three modes, G_DISPLAY_PROPERTY is
            ' left as it was.
            Dim lineNum As Integer = G_INI_COMPATT.Count - FIXED_COLUMN_COUNT
            G_DISPLAY_PROPERTY.Clear()
            If (lineNum > 0) Then
                For Each line As String In G_INI_COMPATT.Skip(FIXED_COLUMN_COUNT)
                    G_DISPLAY_PROPERTY.Add(line)
                Next
            End If
        ElseIf (radioButtonUserProperty.Checked) Then
            G_INI_GETATT = "1"
        ElseIf (radioButtonConfigProperty.Checked) Then
            G_INI_GETATT = "2"
        ElseIf radioButtonUserAndConfigProperty.Checked = True Then
            G_INI_GETATT = "3"
        End If
        ' If none of the three radio buttons is checked, G_INI_CSVIN_TYPE keeps its previous
        ' value.
        If radioButtonFileNameAsCsvKey.Checked Then G_INI_CSVIN_TYPE = 0
        If radioButtonFileNameAndConfigAsCsvKey.Checked Then G_INI_CSVIN_TYPE = 1
        If radioButtonPropertyNameAsCsvKey.Checked Then G_INI_CSVIN_TYPE = 2
        ' The key name is saved whichever CSV mode is chosen, but it is only restored into the
        ' combo box when the mode is the property-name mode.
        G_INI_CSVIN_KEY = comboBoxCsvKeyPropertyName.Text
        ShouldRefreshOnlyBlankCell = If(checkBoxBlankOnly.Checked, "1", "0")
        WriteToIniFile()
        MainForm.RefreshDisplay(False)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The file is emptied before any key is written. As a result, CompAtt keys from a longer
    ''' earlier list, and any key not written below, disappear from strINIPath.
    ''' </summary>
    Private Sub WriteToIniFile()
        System.IO.File.WriteAllText(strINIPath, String.Empty)
        fncWriteValueString("SystemData", "レベル", G_INI_SYSTEM(0).ToString(), strINIPath)
        fncWriteValueString("SystemData", "ファイル名", G_INI_SYSTEM(1).ToString(), strINIPath)
        fncWriteValueString("SystemData", "フォルダ名", G_INI_SYSTEM(2).ToString(), strINIPath)
        fncWriteValueString("SystemData", "コンフィギュレーション名", G_INI_SYSTEM(3).ToString(), strINIPath)
        fncWriteValueString("SystemData", "評価値", G_INI_SYSTEM(4).ToString(), strINIPath)
        fncWriteValueString("Status1", "同一名称", G_INI_SAMENAME, strINIPath)
        fncWriteValueString("Jyogai", "エンベロープ", G_INI_ENVELOPE, strINIPath)
        fncWriteValueString("Jyogai", "部品表除外", G_INI_BUHINHYO, strINIPath)
        fncWriteValueString("Jyogai", "非表示", G_INI_HIDE, strINIPath)
        fncWriteValueString("GetAttSW", "GetAtt", G_INI_GETATT, strINIPath)
        fncWriteValueString("Display", "既存のプロパティ値を選択肢に加える", ShouldAddExistingPropToSelection, strINIPath)


        ' Keys are numbered from 1 (CompAtt1, CompAtt2, and so on) in the list's display order.
        ' They are written straight from the list view, so the rows are saved even when the
        ' specific-property mode is not selected.
        Dim row As Integer = 1

        For Each item As ListViewItem In ListViewSpecificProperty.Items
            fncWriteValueString("CompAtt", "CompAtt" & row.ToString, "0," & item.SubItems(0).Text & "," & item.SubItems(0).Text & "," & (If(item.SubItems(1).Text.Contains("コンフィ"), "C", "U")) & "," & "SW," & item.SubItems(2).Text & "," & If(item.SubItems(3).Text = "○", "1", "0"), strINIPath)
            row += 1
        Next

        fncWriteValueString("CSVReading", "読込みキー項目", G_INI_CSVIN_TYPE, strINIPath)
        fncWriteValueString("CSVReading", "CSV読込みプロパティ項目名", G_INI_CSVIN_KEY, strINIPath)
        fncWriteValueString("CSVReading", "空白のプロパティ値のみ更新", ShouldRefreshOnlyBlankCell, strINIPath)
    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs after the constructor has filled the combo boxes, so a saved CSV key can be shown as
    ''' combo text. The list view is appended to and never cleared here.
    ''' </summary>
    Private Sub OptionDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.checkBoxShowLevel.Checked = (G_INI_SYSTEM(0) = 1)
        Me.checkBoxShowFileName.Checked = (G_INI_SYSTEM(1) = 1)
        Me.checkBoxShowFolderName.Checked = (G_INI_SYSTEM(2) = 1)
        Me.checkBoxShowConfigName.Checked = (G_INI_SYSTEM(3) = 1)
        Me.checkBoxShowValue.Checked = (G_INI_SYSTEM(4) = 1)
        Me.checkBoxExceptSamePart.Checked = (G_INI_SAMENAME = "1")
        Me.checkBoxExceptEnvelope.Checked = (G_INI_ENVELOPE = "1")
        Me.checkBoxExceptNotInBOM.Checked = (G_INI_BUHINHYO = "1")
        Me.checkBoxExceptInvisible.Checked = (G_INI_HIDE = "1")
        Select Case G_INI_GETATT
            Case "0"
                Me.radioButtonSpecificProperty.Checked = True
            Case "1"
                Me.radioButtonUserProperty.Checked = True
            Case "2"
                Me.radioButtonConfigProperty.Checked = True
            Case "3"
                Me.radioButtonUserAndConfigProperty.Checked = True
            ' An unrecognised mode rewrites GetAtt as "0" in the file and shows the
            ' specific-property mode, but G_INI_GETATT itself keeps its value.
            Case Else
                fncWriteValueString("GetAttSW", "GetAtt", "0", strINIPath)
                Me.radioButtonSpecificProperty.Checked = True
        End Select
        Me.checkBoxAddPropertyToSelection.Checked = (ShouldAddExistingPropToSelection = "1")
        Select Case G_INI_CSVIN_TYPE
            Case "0"
                Me.radioButtonFileNameAsCsvKey.Checked = True
            Case "1"
                Me.radioButtonFileNameAndConfigAsCsvKey.Checked = True
            Case "2"
                Me.radioButtonPropertyNameAsCsvKey.Checked = True
                Me.comboBoxCsvKeyPropertyName.Text = G_INI_CSVIN_KEY
            ' An unrecognised CSV mode is reset to "0" in the global, but the file is only updated
            ' when OK is pressed.
            Case Else
                G_INI_CSVIN_TYPE = "0"
                Me.radioButtonFileNameAsCsvKey.Checked = True
        End Select
        Me.checkBoxBlankOnly.Checked = (ShouldRefreshOnlyBlankCell = "1")

        If (G_DISPLAY_PROPERTY.Count >= 1) Then
            For i = 0 To G_DISPLAY_PROPERTY.Count - 1
                If (Not IsNothing(G_DISPLAY_PROPERTY.Item(i))) Then
                    Dim sItem As String()
                    ' The fields are read by position: 1 is the name, 3 is U or C, 5 is the CSV
                    ' name and 6 is the editable flag. For example,
                    ' "0,Material,Material,U,SW,a.csv,1" gives Material, ユーザ定義, a.csv and ○,
                    ' because CBool("1") is True.
                    sItem = Split(G_DISPLAY_PROPERTY.Item(i), ",")
                    Dim lvi As ListViewItem = New ListViewItem(sItem(1))
                    lvi.SubItems.Add(If(sItem(3) = "U", "ユーザ定義", "コンフィギュレーション"))
                    lvi.SubItems.Add(sItem(5))
                    lvi.SubItems.Add(If(CBool(sItem(6)), "○", "×"))
                    ListViewSpecificProperty.Items.Add(lvi)
                End If
            Next
        End If
    End Sub

    Private Sub buttonAddDisplayProperty_Click(sender As Object, e As EventArgs) Handles buttonAddDisplayProperty.Click
        ' Both a name and a type are required, but the CSV name may stay empty.
        If (comboBoxNewPropertyFieldName.Text <> "" AndAlso ComboBoxNewPropertyType.Text <> "") Then
            AddUniqueItemToListView(comboBoxNewPropertyFieldName.Text, ComboBoxNewPropertyType.Text, textBoxNewPropertyCsvName.Text, checkBoxEditable.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the single selected row with the editor's values. The duplicate check skips that
    ''' row itself, so a row can be saved again with its own name and type unchanged.
    ''' </summary>
    Private Sub buttonReloadDisplayProperty_Click(sender As Object, e As EventArgs) Handles buttonReloadDisplayProperty.Click
        If (ListViewSpecificProperty.SelectedItems.Count = 1) Then
            Dim currentIndex As Int32 = ListViewSpecificProperty.SelectedItems(0).Index
            For Each item As ListViewItem In ListViewSpecificProperty.Items
                If item.Index <> currentIndex AndAlso item.SubItems(0).Text = comboBoxNewPropertyFieldName.Text AndAlso item.SubItems(1).Text = ComboBoxNewPropertyType.Text Then
                    MsgBox("指定したプロパティが既に存在します。", MsgBoxStyle.Exclamation, "プロパティ編集登録ツール")
                    Exit Sub
                End If
            Next
            Dim lvi As ListViewItem = New ListViewItem(comboBoxNewPropertyFieldName.Text)
            lvi.SubItems.Add(ComboBoxNewPropertyType.Text)
            lvi.SubItems.Add(textBoxNewPropertyCsvName.Text)
            lvi.SubItems.Add(If(checkBoxEditable.Checked, "○", "×"))
            ListViewSpecificProperty.Items(currentIndex) = lvi
        End If
    End Sub

    ''' <summary>
    ''' A row is unique by its name and type together. For example, Material can be listed once as
    ''' ユーザ定義 and once as コンフィギュレーション, but a second ユーザ定義 Material is rejected with a message.
    ''' </summary>
    Private Sub AddUniqueItemToListView(ByVal propName As String, ByVal type As String, ByVal csvName As String, ByVal editable As Boolean)
        For Each item As ListViewItem In ListViewSpecificProperty.Items
            If item.SubItems(0).Text = propName AndAlso item.SubItems(1).Text = type Then
                MsgBox("指定したプロパティが既に存在します。", MsgBoxStyle.Exclamation, "プロパティ編集登録ツール")
                Exit Sub
            End If
        Next

        Dim lvi As ListViewItem = New ListViewItem(propName)
        lvi.SubItems.Add(type)
        lvi.SubItems.Add(csvName)
        lvi.SubItems.Add(If(editable, "○", "×"))
        ListViewSpecificProperty.Items.Add(lvi)
    End Sub

    ''' <summary>
    ''' After removing the selected rows, the editor fields are cleared and editable goes back to
    ''' checked, so that fields from a deleted row are not added again by mistake.
    ''' </summary>
    Private Sub buttonDeleteDisplayPropertyRow_Click(sender As Object, e As EventArgs) Handles buttonDeleteDisplayPropertyRow.Click
        For Each item In ListViewSpecificProperty.SelectedItems()
            Me.ListViewSpecificProperty.Items.Remove(item)
        Next
        comboBoxNewPropertyFieldName.Text = ""
        ComboBoxNewPropertyType.SelectedIndex = -1
        textBoxNewPropertyCsvName.Text = ""
        checkBoxEditable.Checked = True
    End Sub

    ''' <summary>
    ''' Every control that edits the specific-property list, including the existing-value option, is
    ''' usable only while this mode is selected.
    ''' </summary>
    Private Sub radioButtonSpecificProperty_CheckedChanged(sender As Object, e As EventArgs) Handles radioButtonSpecificProperty.CheckedChanged
        ListViewSpecificProperty.Enabled = radioButtonSpecificProperty.Checked
        comboBoxNewPropertyFieldName.Enabled = radioButtonSpecificProperty.Checked
        ComboBoxNewPropertyType.Enabled = radioButtonSpecificProperty.Checked
        textBoxNewPropertyCsvName.Enabled = radioButtonSpecificProperty.Checked
        checkBoxEditable.Enabled = radioButtonSpecificProperty.Checked
        buttonAddDisplayProperty.Enabled = radioButtonSpecificProperty.Checked
        buttonDeleteDisplayPropertyRow.Enabled = radioButtonSpecificProperty.Checked
        buttonListUp.Enabled = radioButtonSpecificProperty.Checked
        buttonListDown.Enabled = radioButtonSpecificProperty.Checked
        buttonNewPropertyCsv.Enabled = radioButtonSpecificProperty.Checked
        checkBoxAddPropertyToSelection.Enabled = radioButtonSpecificProperty.Checked
        buttonReloadDisplayProperty.Enabled = radioButtonSpecificProperty.Checked
    End Sub

    ''' <summary>
    ''' Only the chosen path is put into the text box. The file itself is not opened here.
    ''' </summary>
    Private Sub buttonNewPropertyCsv_Click(sender As Object, e As EventArgs) Handles buttonNewPropertyCsv.Click
        Dim openFileDialog As New OpenFileDialog()
        openFileDialog.Filter = "CSV files (*.csv)|*.csv"
        openFileDialog.Title = "プロパティ編集登録ツール"
        If (openFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            textBoxNewPropertyCsvName.Text = openFileDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' Moves the single selected row up one place by removing it and reinserting it. Selected is
    ''' set again afterwards so the same row stays selected for repeated clicks. The top row does
    ''' not move.
    ''' </summary>
    Private Sub buttonListUp_Click(sender As Object, e As EventArgs) Handles buttonListUp.Click
        If (ListViewSpecificProperty.SelectedItems.Count = 1) Then
            Dim selectedItem As ListViewItem = ListViewSpecificProperty.SelectedItems(0)
            Dim index As Integer = selectedItem.Index
            If (index > 0) Then
                ListViewSpecificProperty.Items.RemoveAt(index)
                ListViewSpecificProperty.Items.Insert(index - 1, selectedItem)
                selectedItem.Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors buttonListUp_Click: the last row cannot move down, and the moved row is selected
    ''' again afterwards.
    ''' </summary>
    Private Sub buttonListDown_Click(sender As Object, e As EventArgs) Handles buttonListDown.Click
        If (ListViewSpecificProperty.SelectedItems.Count = 1) Then
            Dim selectedItem As ListViewItem = ListViewSpecificProperty.SelectedItems(0)
            Dim index As Integer = selectedItem.Index
            If (index < ListViewSpecificProperty.Items.Count - 1) Then
                ListViewSpecificProperty.Items.RemoveAt(index)
                ListViewSpecificProperty.Items.Insert(index + 1, selectedItem)
                selectedItem.Selected = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected row into the editor fields, which is where
    ''' buttonReloadDisplayProperty_Click and buttonAddDisplayProperty_Click take their values from.
    ''' The editable box is checked only for "○".
    ''' </summary>
    Private Sub ListViewSpecificProperty_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListViewSpecificProperty.SelectedIndexChanged
        If (ListViewSpecificProperty.SelectedItems.Count = 1) Then
            Dim selectedItem As ListViewItem = ListViewSpecificProperty.SelectedItems(0)

            comboBoxNewPropertyFieldName.Text = selectedItem.SubItems(0).Text
            ComboBoxNewPropertyType.Text = selectedItem.SubItems(1).Text
            textBoxNewPropertyCsvName.Text = selectedItem.SubItems(2).Text
            checkBoxEditable.Checked = (selectedItem.SubItems(3).Text = "○")
        End If
    End Sub

    ''' <summary>
    ''' The key combo box accepts input only while the property-name CSV mode is selected.
    ''' </summary>
    Private Sub radioButtonPropertyNameAsCsvKey_CheckedChanged(sender As Object, e As EventArgs) Handles radioButtonPropertyNameAsCsvKey.CheckedChanged
        comboBoxCsvKeyPropertyName.Enabled = radioButtonPropertyNameAsCsvKey.Checked
    End Sub
End Class
