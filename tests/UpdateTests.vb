''' <summary>
''' Checks that the refresh button writes checked grid rows into the parts of an assembly, and how
''' it reports errors. Component p-1 uses the existing Default configuration, while q-1 points at a
''' Gone configuration that q.SLDPRT lacks, so that row cannot be written. Refresh answers message
''' boxes in order with the given replies, and "OK" once they run out. It returns the texts seen.
''' </summary>
Public Class UpdateTests
    Inherits AddinTest

    ''' <summary>
    ''' The refresh writes this log. One test holds it open to block the run.
    ''' </summary>
    Private ReadOnly logPath As String = Path.Combine(AddinFolder, "SWCK_EditProperty.txt")

    Public Sub New()
        Doc("top.SLDASM", "[Configuration Default]", "[Component p-1]", "File=p.SLDPRT", "Configuration=Default", "[Component q-1]", "File=q.SLDPRT", "Configuration=Gone")
        ' p has properties at document level and in two configurations, to show what the delete
        ' option removes.
        Doc("p.SLDPRT", "[Properties]", "古い=x", "[Configuration Other]", "古いO=z", "[Configuration Default]", "古いC=y")
        Doc("q.SLDPRT", "[Configuration Default]")
        ' 部品番号 is U and 材質 is C, so the assertions read them at "" and at "Default" respectively.
        Ini("[CompAtt]", "CompAtt1=0,部品番号,部品番号,U,SW,,1", "CompAtt2=0,材質,材質,C,SW,,1")
        Open("top.SLDASM")
    End Sub

    Private Function Refresh(ByVal ParamArray replies() As Object) As List(Of String)
        Using dialogs As New Dialogs(replies)
            Form.ButtonRefresh.PerformClick()
            Return dialogs.Seen
        End Using
    End Function

    ''' <summary>
    ''' Cells(0) is the check column that marks a row for the update.
    ''' </summary>
    Private Sub SetRow(ByVal row As Integer, ByVal number As String, ByVal material As String)
        With Form.DataGridViewMain.Rows(row)
            .Cells(0).Value = True
            .Cells(Column("部品番号(U)")).Value = number
            .Cells(Column("材質(C)")).Value = material
        End With
    End Sub

    <Fact>
    Public Sub CheckedRowsAreWrittenAndLogged()
        ' Row 1 is p.SLDPRT; row 0 is the assembly and row 2 is q, as the Rows check below shows.
        SetRow(1, "P-1", "SS400")
        Assert.Equal({"プロパティを更新しました。"}, Refresh())
        Assert.Equal("P-1", Prop("p.SLDPRT", "", "部品番号"))
        Assert.Equal("SS400", Prop("p.SLDPRT", "Default", "材質"))
        ' A C property goes only to the configuration, not to the document level.
        Assert.Equal("", Prop("p.SLDPRT", "", "材質"))
        Assert.Equal("x", Prop("p.SLDPRT", "", "古い"))
        Assert.EndsWith("[Default]を更新しました(正常)" & vbCrLf, File.ReadAllText(logPath))
        Assert.Equal({"top.SLDASM|", " p.SLDPRT|P-1", " q.SLDPRT|"}, Rows(3, Column("部品番号(U)")))
        Assert.Null(Form.DataGridViewMain.Rows(1).Cells(Column("材質(C)⇒(評価値)")).Value)
    End Sub

    <Fact>
    Public Sub DeletingExistingPropertiesFirstAsks()
        Form.CheckBoxDeletePropertyWhenRefresh.Checked = True
        SetRow(1, "P-1", "SS400")
        ' "No" stops the whole refresh, so nothing is written.
        Assert.Equal({"プロパティ更新時に既存のプロパティを全て削除します。よろしいですか。"}, Refresh("No"))
        Assert.Equal("", Prop("p.SLDPRT", "", "部品番号"))
        Refresh("Yes")
        ' Only the document level and the row's Default configuration are cleared. Other keeps
        ' 古いO.
        Assert.Equal({"", "", "P-1", "z"}, {Prop("p.SLDPRT", "", "古い"), Prop("p.SLDPRT", "Default", "古いC"), Prop("p.SLDPRT", "", "部品番号"), Prop("p.SLDPRT", "Other", "古いO")})
    End Sub

    <Fact>
    Public Sub NothingIsWrittenWithoutACheckedRowOrWhileTheLogIsHeld()
        Assert.Equal({"更新対象が選択されていません。"}, Refresh())
        SetRow(1, "P-1", "SS400")
        ' With FileShare.None the log cannot be opened, so the refresh refuses before writing
        ' anything.
        Using held As New FileStream(logPath, FileMode.Create, FileAccess.ReadWrite, FileShare.None)
            Assert.Equal({"ログファイルが開かれているため実行できません。"}, Refresh())
        End Using
        Assert.Equal("", Prop("p.SLDPRT", "", "部品番号"))
    End Sub

    <Fact>
    Public Sub FailedWritesAreReported()
        SetRow(1, "P-1", "SS400")
        SetRow(2, "Q-1", "SS400")
        Assert.Equal({"プロパティを更新しました。一部更新に失敗があります。"}, Refresh())
        ' The log shows the folder with backslashes, hence the replace.
        Assert.Contains("[q.SLDPRT][" & Folder.Replace("/", "\") & "][Gone]は更新できませんでした。", File.ReadAllText(logPath))
        Assert.Equal("P-1", Prop("p.SLDPRT", "", "部品番号"))
        SetRow(1, "P-2", "SS400")
        ' Pointing the path cell at a missing file makes every checked row fail.
        Form.DataGridViewMain.Rows(1).Cells(4).Value = Path.Combine(Folder, "missing")
        Assert.Equal({"全てのプロパティ更新に失敗しました。"}, Refresh())
        Assert.Equal("P-1", Prop("p.SLDPRT", "", "部品番号"))
        ' A failed property before one that is written still fails the row.
        Ini("[CompAtt]", "CompAtt1=0,,無名,U,SW,,1", "CompAtt2=0,部品番号,部品番号,U,SW,,1")
        ' Reopening rereads the ini, so the grid's columns follow the new CompAtt list.
        Open("top.SLDASM")
        Form.DataGridViewMain.Rows(1).Cells(0).Value = True
        Assert.Equal({"プロパティを更新しました。一部更新に失敗があります。"}, Refresh())
    End Sub
End Class
