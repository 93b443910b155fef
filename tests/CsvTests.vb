''' <summary>
''' The constructor writes top.SLDASM with p-1 and two bolt components in configurations M8 and M10,
''' their part files, and mat.txt as the pick list for 材質. OpenWith writes an ini with the columns
''' 部品番号(U) and 材質(C) followed by the given settings, then opens the assembly. Load writes in.csv,
''' lets the file dialog answer with it, clicks the load button and returns the messages shown.
''' Export is checked for doubled quotes around a value holding a comma and quotes. Import is
''' checked keyed by file name in any letter case, by file and configuration, and by a chosen
''' column, as well as in blanks-only mode and with the key column missing.
''' </summary>
Public Class CsvTests
    Inherits AddinTest

    Public Sub New()
        Doc("top.SLDASM", "[Configuration Default]", "[Component p-1]", "File=p.SLDPRT",
            "[Component b-1]", "File=bolt.SLDPRT", "Configuration=M8", "[Component b-2]", "File=bolt.SLDPRT", "Configuration=M10")
        Doc("p.SLDPRT", "[Properties]", "部品番号=P-0", "[Configuration Default]")
        Doc("bolt.SLDPRT", "[Properties]", "部品番号=B-8", "[Configuration M8]", "材質=SS400", "[Configuration M10]")
        File.WriteAllLines(Path.Combine(Folder, "mat.txt"), {"SS400", "SUS304"})
    End Sub

    Private Sub OpenWith(ByVal ParamArray settings() As String)
        Ini({"[CompAtt]", "CompAtt1=0,部品番号,部品番号,U,SW,,1", "CompAtt2=0,材質,材質,C,SW," & Path.Combine(Folder, "mat.txt") & ",1", "[CSVReading]"}.Concat(settings).ToArray())
        Open("top.SLDASM")
    End Sub

    Private Function Load(ByVal ParamArray lines() As String) As List(Of String)
        File.WriteAllLines(Path.Combine(Folder, "in.csv"), lines)
        Using dialogs As New Dialogs(Path.Combine(Folder, "in.csv"))
            Form.ButtonLoadCSV.PerformClick()
            Return dialogs.Seen
        End Using
    End Function

    <Fact>
    Public Sub ExportWritesTheVisibleColumnsAndTheKeys()
        OpenWith("[SystemData]", "ファイル名=0", "フォルダ名=0")
        Form.DataGridViewMain.Rows(1).Cells(Column("部品番号(U)")).Value = "P,""0"""
        Using dialogs As New Dialogs(Path.Combine(Folder, "out"))
            Form.ButtonExportAsCSV.PerformClick()
            Assert.Equal({"CSVファイルが保存されました: " & Path.Combine(Folder, "out.csv")}, dialogs.Seen)
        End Using
        Assert.Equal({"No.,レベル,ファイル名,ｺﾝﾌｨｷﾞｭﾚｰｼｮﾝ名,部品番号(U),⇒(評価値),材質(C),⇒(評価値)",
                      "1,0,top.SLDASM,Default,,,,",
                      "2,1, p.SLDPRT,Default,""P,""""0"""""",P-0,,",
                      "3,1, bolt.SLDPRT,M8,B-8,B-8,SS400,SS400",
                      "4,1, bolt.SLDPRT,M10,B-8,B-8,,"}, File.ReadAllLines(Path.Combine(Folder, "out.csv")))
    End Sub

    <Fact>
    Public Sub ImportByFileNameFillsQuotedShortAndPickListFields()
        OpenWith("読込みキー項目=0", "空白のプロパティ値のみ更新=0")
        Assert.Empty(Load("No.,ファイル名,部品番号(U),⇒(評価値),材質(C)", "1,p.SLDPRT,""P,1"",old,SUS304", "2,BOLT.SLDPRT,B-1,,A5052", "3,top.SLDASM,A-1"))
        Assert.Equal({"top.SLDASM|A-1||", " p.SLDPRT|P,1||SUS304", " bolt.SLDPRT|B-1||", " bolt.SLDPRT|B-1||"},
                     Rows(3, Column("部品番号(U)"), Column("部品番号(U)⇒(評価値)"), Column("材質(C)")))
    End Sub

    <Fact>
    Public Sub ImportOfBlanksOnlyKeepsFilledCells()
        OpenWith("読込みキー項目=0", "空白のプロパティ値のみ更新=1")
        Load("ファイル名,部品番号(U),材質(C)", "p.SLDPRT,P-9,SUS304")
        Assert.Equal(" p.SLDPRT|P-0|SUS304", Rows(3, Column("部品番号(U)"), Column("材質(C)"))(1))
    End Sub

    <Fact>
    Public Sub ImportByFileAndConfiguration()
        OpenWith("読込みキー項目=1", "空白のプロパティ値のみ更新=0")
        Load("ファイル名,ｺﾝﾌｨｷﾞｭﾚｰｼｮﾝ名,材質(C)", "bolt.SLDPRT,M10,SUS304")
        Assert.Equal({"top.SLDASM|", " p.SLDPRT|", " bolt.SLDPRT|SS400", " bolt.SLDPRT|SUS304"}, Rows(3, Column("材質(C)")))
    End Sub

    <Fact>
    Public Sub ImportByAChosenProperty()
        OpenWith("読込みキー項目=2", "CSV読込みプロパティ項目名=部品番号(U)", "空白のプロパティ値のみ更新=0")
        Load("部品番号(U),材質(C)", "B-8,SUS304")
        Assert.Equal({"", "", "SUS304", "SUS304"}, Rows(Column("材質(C)")))
    End Sub

    <Fact>
    Public Sub ImportWithoutTheKeyColumnChangesNothing()
        OpenWith("読込みキー項目=0", "空白のプロパティ値のみ更新=0")
        Assert.Equal({"キー項目名が見つかりません。"}, Load("部品番号(U),材質(C)", "B-8,SUS304"))
        Assert.Equal({"", "", "SS400", ""}, Rows(Column("材質(C)")))
    End Sub
End Class
