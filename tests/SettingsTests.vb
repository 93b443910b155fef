''' <summary>
''' Checks the options dialog that the main form's settings button opens, using a part with document
''' and configuration properties and an ini that lists two display properties. Settings clicks the
''' button while a Dialogs helper answers the first box with "Yes" and runs the test's action on the
''' option dialog that follows. The first test reads the loaded settings and saves with OK. The
''' second edits the property list, then cancels, and checks that neither the ini nor
''' G_DISPLAY_PROPERTY changed.
''' </summary>
Public Class SettingsTests
    Inherits AddinTest

    ''' <summary>
    ''' The constructor writes this file, and both tests read it back to see what OK and Cancel left
    ''' in it.
    ''' </summary>
    Private ReadOnly iniPath As String = Path.Combine(AddinFolder, "BrinoNix.ini")

    Public Sub New()
        Doc("p.SLDPRT", "[Properties]", "部品番号=P-1", "名称=板", "[Configuration Default]", "材質=SS400")
        ' Going by the first test's expected rows, U shows as ユーザ定義 and C as コンフィギュレーション, the
        ' sixth field is the CSV name, and a last field of 1 or 0 shows as ○ or ×.
        Ini("[CompAtt]", "CompAtt1=0,部品番号,部品番号,U,SW,,1", "CompAtt2=0,材質,材質,C,SW,list.txt,0",
            "[Jyogai]", "エンベロープ=1", "[CSVReading]", "読込みキー項目=2", "CSV読込みプロパティ項目名=部品番号(U)")
        ' Open runs TryGetIniData, so the ini must be written before this call.
        Open("p.SLDPRT")
    End Sub

    Private Function Settings(ByVal work As Action(Of OptionDialog)) As List(Of String)
        ' "Yes" answers the box that appears before the option dialog, which the second test's
        ' Seen lists first. Leaving the Using rethrows any assertion that failed inside the
        ' action.
        Using dialogs As New Dialogs("Yes", New Action(Of Form)(Sub(f) work(CType(f, OptionDialog))))
            Form.ButtonSettings.PerformClick()
            Return dialogs.Seen
        End Using
    End Function

    ''' <summary>
    ''' Each list row becomes its subitems joined by "|", so an empty CSV name gives
    ''' "部品番号|ユーザ定義||○".
    ''' </summary>
    Private Shared Function Items(ByVal dialog As OptionDialog) As String()
        Return (From item As ListViewItem In dialog.ListViewSpecificProperty.Items
                Select String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    <Fact>
    Public Sub DialogShowsTheSettingsAndOkWritesThem()
        ' These are captured inside the action because the dialog is closed once Settings returns.
        Dim shown As String() = Nothing, envelope, keyByProperty As Boolean, key As String = Nothing
        Settings(Sub(dialog)
                     shown = Items(dialog)
                     envelope = dialog.checkBoxExceptEnvelope.Checked
                     keyByProperty = dialog.radioButtonPropertyNameAsCsvKey.Checked
                     key = dialog.comboBoxCsvKeyPropertyName.Text
                     dialog.comboBoxNewPropertyFieldName.Text = "名称"
                     dialog.ComboBoxNewPropertyType.Text = "ユーザ定義"
                     dialog.checkBoxExceptInvisible.Checked = True
                     dialog.buttonAddDisplayProperty.PerformClick()
                     dialog.buttonOK.PerformClick()
                 End Sub)
        ' These rows were read before the add, so the new 名称 entry is not among them.
        Assert.Equal({"部品番号|ユーザ定義||○", "材質|コンフィギュレーション|list.txt|×"}, shown)
        Assert.True(envelope AndAlso keyByProperty)
        Assert.Equal("部品番号(U)", key)
        Dim written = File.ReadAllLines(iniPath)
        ' The added property is numbered after the two existing entries.
        Assert.Contains("CompAtt3=0,名称,名称,U,SW,,1", written)
        Assert.Contains("非表示=1", written)
        Assert.Contains("エンベロープ=1", written)
        ' After OK the grid has a 名称(U) column filled from the part's document property.
        Assert.Equal("板", Form.DataGridViewMain.Rows(0).Cells(Column("名称(U)")).Value)
    End Sub

    <Fact>
    Public Sub PropertyListIsEditedAndCancelKeepsTheSettings()
        ' The file is kept whole so that Cancel can be shown to leave it unchanged byte for byte.
        Dim before = File.ReadAllText(iniPath)
        Dim steps As New List(Of String())
        Dim fields As String = Nothing
        Dim seen = Settings(Sub(dialog)
                                dialog.comboBoxNewPropertyFieldName.Text = "部品番号"
                                dialog.ComboBoxNewPropertyType.Text = "ユーザ定義"
                                ' 部品番号 already exists, so the add is refused. The Dialogs default
                                ' "OK" answers the message.
                                dialog.buttonAddDisplayProperty.PerformClick()
                                ' Selecting the row loads its values into the editors, giving
                                ' "材質|コンフィギュレーション|list.txt|False".
                                dialog.ListViewSpecificProperty.Items(1).Selected = True
                                fields = dialog.comboBoxNewPropertyFieldName.Text & "|" & dialog.ComboBoxNewPropertyType.Text & "|" & dialog.textBoxNewPropertyCsvName.Text & "|" & dialog.checkBoxEditable.Checked
                                dialog.checkBoxEditable.Checked = True
                                ' Reload applies the ticked checkbox to the selected row, so 材質's
                                ' × becomes ○ in steps(0).
                                dialog.buttonReloadDisplayProperty.PerformClick()
                                steps.Add(Items(dialog))
                                dialog.ListViewSpecificProperty.Items(1).Selected = True
                                dialog.buttonListUp.PerformClick()
                                steps.Add(Items(dialog))
                                ' Down undoes the up, which shows that the selection stayed on the
                                ' moved 材質.
                                dialog.buttonListDown.PerformClick()
                                steps.Add(Items(dialog))
                                dialog.buttonDeleteDisplayPropertyRow.PerformClick()
                                steps.Add(Items(dialog))
                                ' After the delete the editors are empty and the type has no
                                ' selection, which gives "/-1".
                                fields &= "/" & dialog.comboBoxNewPropertyFieldName.Text & dialog.textBoxNewPropertyCsvName.Text & dialog.ComboBoxNewPropertyType.SelectedIndex
                                dialog.buttonCancel.PerformClick()
                            End Sub)
        Assert.Equal({"編集中の内容は失われます。よろしいですか？", "指定したプロパティが既に存在します。"}, seen)
        Assert.Equal("材質|コンフィギュレーション|list.txt|False/-1", fields)
        Assert.Equal({"部品番号|ユーザ定義||○", "材質|コンフィギュレーション|list.txt|○"}, steps(0))
        Assert.Equal({"材質|コンフィギュレーション|list.txt|○", "部品番号|ユーザ定義||○"}, steps(1))
        Assert.Equal(steps(0), steps(2))
        Assert.Equal({"部品番号|ユーザ定義||○"}, steps(3))
        Assert.Equal(before, File.ReadAllText(iniPath))
        ' The in-memory list still holds its two entries after Cancel.
        Assert.Equal(2, G_DISPLAY_PROPERTY.Count)
    End Sub
End Class
