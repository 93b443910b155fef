''' <summary>
''' Each test writes documents and an ini, opens top.SLDASM or a part in the form, and reads the
''' grid back. Assembly writes top.SLDASM with 部品番号=A-1, a Default configuration and one [Component]
''' section per argument, splitting each argument at ";" into the section name and its key=value
''' lines. The tests check that rows follow feature order rather than name order, with levels, that
''' [Jyogai] leaves out envelope, BOM-excluded and hidden components, that lightweight components
''' load only after Yes, and how [CompAtt] and GetAtt choose the columns. Others cover pick lists,
''' merged same-name rows, saved column widths and row checking.
''' </summary>
Public Class GridTests
    Inherits AddinTest

    Private Sub Assembly(ByVal ParamArray components() As String)
        Dim lines As New List(Of String) From {"[Properties]", "部品番号=A-1", "[Configuration Default]"}
        For Each component In components
            Dim parts = component.Split(";"c)
            lines.Add("[Component " & parts(0) & "]")
            lines.AddRange(parts.Skip(1))
        Next
        Doc("top.SLDASM", lines.ToArray())
    End Sub

    <Fact>
    Public Sub AssemblyOpensWithOneRowPerComponent()
        Assembly("plate-1;File=plate.SLDPRT", "bolt-1;File=bolt.SLDPRT;Configuration=M8", "bolt-2;File=bolt.SLDPRT;Configuration=M8")
        Doc("plate.SLDPRT", "[Properties]", "部品番号=P-1")
        Doc("bolt.SLDPRT", "[Properties]", "部品番号=B-8", "[Configuration M8]")
        Ini("[CompAtt]", "CompAtt1=0,部品番号,部品番号,U,SW,,1")
        Open("top.SLDASM")
        Assert.Equal({"1|top.SLDASM|Default|A-1", "2| plate.SLDPRT|Default|P-1", "3| bolt.SLDPRT|M8|B-8", "4| bolt.SLDPRT|M8|B-8"},
                     Rows(1, 3, 5, Column("部品番号(U)")))
    End Sub

    <Fact>
    Public Sub TreeKeepsLevelsAndFeatureOrderAndLeavesOutExcludedComponents()
        Assembly("z-1;File=z.SLDPRT", "sub-1;File=sub.SLDASM", "a-1;File=a.SLDPRT", "sup-1;File=a.SLDPRT;State=suppressed",
                 "env-1;File=a.SLDPRT;Envelope=1", "bom-1;File=a.SLDPRT;ExcludeFromBOM=1", "hid-1;File=a.SLDPRT;Visible=0",
                 "link-1;File=link.SLDPRT")
        Doc("sub.SLDASM", "[Component bolt-1]", "File=z.SLDPRT")
        Doc("z.SLDPRT")
        Doc("a.SLDPRT")
        Doc("link.SLDPRT", "[Configuration Default]", "材質=fromparent+top")
        Ini("[Jyogai]", "エンベロープ=1", "部品表除外=1", "非表示=1")
        Open("top.SLDASM")
        Assert.Equal({"0|top.SLDASM", "1| z.SLDPRT", "1| sub.SLDASM", "2|  z.SLDPRT", "1| a.SLDPRT"}, Rows(2, 3))
        Ini("[Jyogai]", "エンベロープ=0", "部品表除外=0", "非表示=0")
        Open("top.SLDASM")
        Assert.Equal(8, Rows(3).Length)
    End Sub

    <Fact>
    Public Sub LightweightComponentsAreResolvedOnlyAfterYes()
        Assembly("a-1;File=a.SLDPRT;State=lightweight")
        Doc("a.SLDPRT")
        Using dialogs As New Dialogs("No")
            Open("top.SLDASM")
            Assert.Equal({"対象アセンブリはライトウェイト構成部品を含んでいます。解除して処理を続行しますか？"}, dialogs.Seen)
        End Using
        Assert.Equal({"top.SLDASM"}, Rows(3))
        Using dialogs As New Dialogs("Yes")
            Open("top.SLDASM")
        End Using
        Assert.Equal({"top.SLDASM", " a.SLDPRT"}, Rows(3))
    End Sub

    <Fact>
    Public Sub ColumnsComeFromTheListOrFromTheDocumentsProperties()
        Assembly("a-1;File=a.SLDPRT")
        Doc("a.SLDPRT", "[Properties]", "名称=板", "UNIT_OF_MEASURE=mm", "[Configuration Default]", "材質=SS400")
        Dim headers = Function() (From c As DataGridViewColumn In Form.DataGridViewMain.Columns Skip 6 Select c.Name).ToArray()
        Ini("[CompAtt]", "CompAtt1=0,部品番号,部品番号,U,SW,,1", "CompAtt2=0,名称,名称,U", "CompAtt3=0,材質,材質,C,SW,,1")
        Open("top.SLDASM")
        Assert.Equal({"部品番号(U)", "部品番号(U)⇒(評価値)"}, headers())
        Ini("[CompAtt]", "CompAtt1=0,部品番号,部品番号,U,SW,,1", "CompAtt3=0,材質,材質,C,SW,,1")
        Open("top.SLDASM")
        Assert.Equal(2, headers().Length)
        Ini("[GetAttSW]", "GetAtt=1")
        Open("top.SLDASM")
        Assert.Equal({"部品番号(U)", "部品番号(U)⇒(評価値)", "名称(U)", "名称(U)⇒(評価値)"}, headers())
        Ini("[GetAttSW]", "GetAtt=2")
        Open("top.SLDASM")
        Assert.Equal({"材質(C)", "材質(C)⇒(評価値)"}, headers())
        Ini("[GetAttSW]", "GetAtt=3")
        Open("top.SLDASM")
        Assert.Equal(6, headers().Length)
        Assert.Equal("SS400", Form.DataGridViewMain.Rows(1).Cells(Column("材質(C)")).Value)
    End Sub

    <Fact>
    Public Sub AComponentWhoseFileIsMissingGivesAnEmptyRow()
        Assembly("a-1;File=a.SLDPRT", "gone-1;File=gone.SLDPRT;Configuration=Default")
        Doc("a.SLDPRT", "[Properties]", "名称=板")
        For Each mode In {"0", "3"}
            Ini("[GetAttSW]", "GetAtt=" & mode, "[CompAtt]", "CompAtt1=0,部品番号,部品番号,U,SW,,1", "CompAtt2=0,材質,材質,C,SW,,1")
            Using dialogs As New Dialogs("Yes", New Action(Of Form)(Sub(f) CType(f, OptionDialog).buttonCancel.PerformClick()))
                Open("top.SLDASM")
                Form.ButtonSettings.PerformClick()
                Assert.Equal({"編集中の内容は失われます。よろしいですか？"}, dialogs.Seen)
            End Using
            Assert.Equal({"top.SLDASM|Default|A-1", " a.SLDPRT|Default|", " ||"}, Rows(3, 5, Column("部品番号(U)")))
        Next
    End Sub

    <Fact>
    Public Sub PickListsAndReadOnlyColumns()
        Assembly("a-1;File=a.SLDPRT", "b-1;File=b.SLDPRT")
        Doc("a.SLDPRT", "[Configuration Default]", "材質=SS400")
        Doc("b.SLDPRT", "[Configuration Default]", "材質=SUS304")
        Directory.CreateDirectory(Path.Combine(AddinFolder, "lists"))
        File.WriteAllLines(Path.Combine(AddinFolder, "lists", "mat.txt"), {"SS400", "A5052"})
        Ini("[CompAtt]", "CompAtt1=0,材質,材質,C,SW,.\lists\mat.txt,1", "CompAtt2=0,名称,名称,U,SW,,0", "[Display]", "既存のプロパティ値を選択肢に加える=0")
        Open("top.SLDASM")
        Dim material = CType(Form.DataGridViewMain.Columns("材質(C)"), DataGridViewComboBoxColumn)
        Assert.Equal({"SS400", "A5052"}, material.Items.Cast(Of String)())
        Assert.Equal({"", "SS400", ""}, Rows(material.Index))
        Assert.True(Form.DataGridViewMain.Columns("名称(U)").ReadOnly)
        Assert.False(material.ReadOnly)
        Ini("[CompAtt]", "CompAtt1=0,材質,材質,C,SW,.\lists\mat.txt,1", "[Display]", "既存のプロパティ値を選択肢に加える=1")
        Open("top.SLDASM")
        Assert.Equal({"", "SS400", "SUS304"}, Rows(Column("材質(C)")))
    End Sub

    <Fact>
    Public Sub SameNameRowsAreHiddenAndQuantitiesMerged()
        Assembly("plate-1;File=plate.SLDPRT", "bolt-1;File=bolt.SLDPRT", "bolt-2;File=bolt.SLDPRT")
        Doc("plate.SLDPRT")
        Doc("bolt.SLDPRT")
        Ini("[Status1]", "同一名称=1")
        Open("top.SLDASM")
        Assert.Equal({"1|top.SLDASM", "2| plate.SLDPRT", "3| bolt.SLDPRT"}, Rows(1, 3))
        Ini("[CompAtt]", "CompAtt1=0,部品番号,部品番号,U,SW,,1", "CompAtt2=0,数量,数量,U,NUM,,1")
        Open("top.SLDASM")
        Assert.Equal({"top.SLDASM|1", " plate.SLDPRT|1", " bolt.SLDPRT|2", "|"}, Rows(3, Column("数量⇒(評価値)")))
    End Sub

    <Fact>
    Public Sub ColumnWidthsAreSavedOnCloseAndReadOnTheNextOpen()
        Doc("p.SLDPRT")
        Open("p.SLDPRT")
        Assert.Equal({32, 40, 64, 100}, Form.DataGridViewMain.Columns.Cast(Of DataGridViewColumn)().Take(4).Select(Function(c) c.Width))
        Form.DataGridViewMain.Columns(3).Width = 150
        Form.ButtonClose.PerformClick()
        Open("p.SLDPRT")
        Assert.Equal(150, Form.DataGridViewMain.Columns(3).Width)
    End Sub

    <Fact>
    Public Sub EditingACellChecksItsRow()
        Doc("p.SLDPRT", "[Properties]", "部品番号=P-1")
        Ini("[CompAtt]", "CompAtt1=0,部品番号,部品番号,U,SW,,1")
        Open("p.SLDPRT")
        With Form.DataGridViewMain
            .CurrentCell = .Rows(0).Cells(Column("部品番号(U)"))
            .BeginEdit(True)
            .EditingControl.Text = "P-2"
            .EndEdit()
            Assert.Equal(True, .Rows(0).Cells(0).Value)
        End With
    End Sub
End Class
