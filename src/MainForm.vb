' Edits SolidWorks custom properties from a grid whose cell 0 is a tick box and whose cells 3, 4
' and 5 give each row's file name, folder and configuration name. Editing any other cell ticks its
' row. ButtonRefresh_Click opens each ticked file silently, lets fncEditG1 write that row's values
' as custom properties, logs a result line per row and then rebuilds the grid through
' RefreshDisplay. CSV export and import use the same quoting convention; the import maps CSV
' headers to grid columns and picks target rows with MatchDataGridViewRow under the key mode in
' G_INI_CSVIN_TYPE. Column widths are written to a text file whenever the form closes.
Imports System.IO
Imports System.Text
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public Class MainForm

    Private bWidthSW As Boolean
    ''' <summary>
    ''' Filled by fncEditG1 with the comma-split fields of the G_INI_COMPATT entry being processed;
    ''' each loop pass overwrites it, so after a call it holds only the last entry's fields.
    ''' </summary>
    Dim strSpINI_CompAtt() As String

    ''' <summary>
    ''' Builds the grid as soon as the designer controls exist, passing False where
    ''' ButtonRefresh_Click, through RefreshDisplay, passes True after an update.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        mdlStart.RefreshDataGridViewMain(Me, False)

    End Sub

    ''' <summary>
    ''' Applies every ticked row to its SolidWorks file. Three checks must pass before anything is
    ''' touched: at least one tick, a log file that can be opened for exclusive writing, and a yes
    ''' to the delete-all prompt when that option is on. The old log is then deleted so that it
    ''' describes only this run.
    ''' </summary>
    Private Sub ButtonRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonRefresh.Click

        Dim FileName As String
        Dim FolderName As String
        Dim iRow As Long
        Dim modeldoc As ModelDoc2

        Dim iErrs As Long
        Dim iWarnings As Long
        Dim noRowUpdated As Boolean = True
        Dim allWritesSucceeded As Boolean = True
        Dim logFilePath As String = My.Application.Info.DirectoryPath & "\SWCK_EditProperty.txt"

        ' A cell value of Nothing counts as unticked, and Any stops at the first ticked row.
        If Not (Aggregate row In DataGridViewMain.Rows.Cast(Of DataGridViewRow)()
                Where row.Cells(0).Value IsNot Nothing AndAlso CBool(row.Cells(0).Value)
                Into Any) Then
            MsgBox(
                "更新対象が選択されていません。",
                MsgBoxStyle.Information, "プロパティ編集登録ツール")
            Return
        End If

        If File.Exists(logFilePath) AndAlso Not IsFileWritable(logFilePath) Then
            MsgBox(
                "ログファイルが開かれているため実行できません。",
                MsgBoxStyle.Critical, "プロパティ編集登録ツール")
            Return
        End If

        If CheckBoxDeletePropertyWhenRefresh.Checked AndAlso
            MsgBox(
                "プロパティ更新時に既存のプロパティを全て削除します。よろしいですか。",
                MsgBoxStyle.YesNo, "プロパティ編集登録ツール") = MsgBoxResult.No Then
            Return
        End If

        ' File.Delete does not throw when the log does not exist yet, so a first run needs no
        ' separate check.
        File.Delete(logFilePath)

        With Me.DataGridViewMain

            For iRow = 0 To .RowCount - 1
                ' Only ticked rows are processed; cells 3 and 4 are trimmed so that stray spaces
                ' do not end up in the joined path.
                If .Rows(iRow).Cells(0).Value = True Then
                    FileName = Trim(CStr(.Rows(iRow).Cells(3).Value))
                    FolderName = Trim(CStr(.Rows(iRow).Cells(4).Value))

                    ' The document type comes from the last six characters, compared in upper
                    ' case: "Frame.sldasm" opens as an assembly, and every other name, whatever
                    ' its extension, opens as a part.
                    If UCase(Microsoft.VisualBasic.Right(FileName, 6)) = "SLDASM" Then
                        modeldoc = swApplication.OpenDoc6(FolderName & "\" & FileName, swDocumentTypes_e.swDocASSEMBLY, swOpenDocOptions_e.swOpenDocOptions_Silent, "", iErrs, iWarnings)
                    Else
                        modeldoc = swApplication.OpenDoc6(FolderName & "\" & FileName, swDocumentTypes_e.swDocPART, swOpenDocOptions_e.swOpenDocOptions_Silent, "", iErrs, iWarnings)
                    End If

                    Dim logEncoding = New System.Text.UTF8Encoding(False)

                    ' When OpenDoc6 returns Nothing, the row gets no log line, stays ticked and
                    ' changes neither flag, so a run in which every open fails ends with the
                    ' all-failed message.
                    If modeldoc IsNot Nothing Then
                        If fncEditG1(modeldoc, iRow) Then
                            File.AppendAllText(logFilePath, "[" & .Rows(iRow).Cells(1).Value & "]" &
                                                       "[" & .Rows(iRow).Cells(2).Value & "]" &
                                                       "[" & Trim(CStr(.Rows(iRow).Cells(3).Value)) & "]" &
                                                       "[" & .Rows(iRow).Cells(4).Value & "]" &
                                                       "[" & .Rows(iRow).Cells(5).Value & "]を更新しました(正常)" & vbCrLf, logEncoding)
                            noRowUpdated = False
                        Else
                            File.AppendAllText(logFilePath, "[" & .Rows(iRow).Cells(1).Value & "]" &
                                                       "[" & .Rows(iRow).Cells(2).Value & "]" &
                                                       "[" & Trim(CStr(.Rows(iRow).Cells(3).Value)) & "]" &
                                                       "[" & .Rows(iRow).Cells(4).Value & "]" &
                                                       "[" & .Rows(iRow).Cells(5).Value & "]は更新できませんでした。" & vbCrLf, logEncoding)
                            allWritesSucceeded = False
                        End If
                        ' The row is unticked after success and after failure alike, so a failed
                        ' row must be ticked again to be retried.
                        .Rows(iRow).Cells(0).Value = 0
                    End If


                End If
                modeldoc = Nothing
            Next iRow

        End With

        ' The grid is rebuilt with True once every row has been handled, whatever the results
        ' were.
        RefreshDisplay(True)

        ' A failed write takes priority over the other outcomes and opens the log in Notepad. The
        ' all-failed message appears only when no write succeeded and none reported failure, which
        ' means every ticked file failed to open.
        If allWritesSucceeded = False Then
            MsgBox("プロパティを更新しました。一部更新に失敗があります。", MsgBoxStyle.Information, "プロパティ編集登録ツール")
            Shell("Notepad.exe " & logFilePath, AppWinStyle.NormalFocus)
        ElseIf noRowUpdated Then
            MsgBox("全てのプロパティ更新に失敗しました。", MsgBoxStyle.Exclamation, "プロパティ編集登録ツール")
        Else
            MsgBox("プロパティを更新しました。", MsgBoxStyle.Information, "プロパティ編集登録ツール")
        End If

    End Sub

    ''' <summary>
    ''' Opens the existing file for writing with no sharing and closes it at once, so any exception,
    ''' such as a lock held by another program, gives False. FileMode.Open neither creates nor
    ''' truncates the file, but it throws on a missing file, which also gives False; that is why
    ''' callers test File.Exists first.
    ''' </summary>
    Public Function IsFileWritable(filePath As String) As Boolean
        Try
            Using stream As FileStream = New System.IO.FileStream(filePath, FileMode.Open, FileAccess.Write, FileShare.None)
                Return True
            End Using
        Catch ex As IOException
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Writes the grid row rowIndex into pDoc's custom properties. Each G_INI_COMPATT entry from
    ''' index 3 on is split on commas into [1] property name, [2] column label and [3] U or C. U
    ''' entries go to the file-level manager (""), and C entries go to the configuration named in
    ''' cell 5. The function returns False when an exception occurs.
    ''' </summary>
    Public Function fncEditG1(pDoc As ModelDoc2,
                           rowIndex As Long) As Boolean

        Dim entryIndex As Long
        Dim lgRet As Long
        Dim iRetc As Integer
        Dim strTarget As String
        Dim strValue As String
        Dim bFlgOK As Boolean

        Try

            Dim swCustPropMgr As CustomPropertyManager
            ' The empty name addresses the file-level properties, so when cell 5 is blank the
            ' configuration manager below addresses that same set.
            swCustPropMgr = pDoc.Extension.CustomPropertyManager("")

            strTarget = Me.DataGridViewMain.Rows.Item(rowIndex).Cells.Item(5).Value
            Dim swCustPropMgrConf As CustomPropertyManager
            swCustPropMgrConf = pDoc.Extension.CustomPropertyManager(strTarget)

            ' Deletion clears the file-level properties and the properties of the configuration
            ' named in cell 5.
            If CheckBoxDeletePropertyWhenRefresh.Checked Then
                ' Deletion runs before any Add3 call, so afterwards both sets hold only the
                ' properties this call adds successfully.
                Dim propertyNamesArray = CType(swCustPropMgr.GetNames, String())
                If propertyNamesArray IsNot Nothing Then
                    For Each propertyName In propertyNamesArray
                        swCustPropMgr.Delete2(propertyName)
                    Next
                End If
                propertyNamesArray = CType(swCustPropMgrConf.GetNames, String())
                If propertyNamesArray IsNot Nothing Then
                    For Each propertyName In propertyNamesArray
                        swCustPropMgrConf.Delete2(propertyName)
                    Next
                End If
            End If


            ' プロパティの追加
            For entryIndex = FIXED_COLUMN_COUNT To UBound(mdlproperty.G_INI_COMPATT)
                ' An entry with fewer than four comma-separated fields makes the index accesses
                ' below throw, and the Catch turns that into a False result for the row.
                strSpINI_CompAtt = Split(mdlproperty.G_INI_COMPATT(entryIndex), ",")
                bFlgOK = True
                strValue = strSpINI_CompAtt(1)
                ' U / C と入力値の取得
                Dim targetHeaderText = strSpINI_CompAtt(2) & If(strSpINI_CompAtt(3) = "U", "(U)", "(C)")
                ' The value comes from the grid column whose Name is the label in field 2 plus
                ' "(U)" when field 3 is exactly "U", and "(C)" otherwise: label "Material" with
                ' "U" searches for "Material(U)". If no column has that name, the value stays
                ' empty and the property is written empty.
                Dim targetCellValue As String = ""
                For Each column As DataGridViewColumn In DataGridViewMain.Columns
                    If column.Name = targetHeaderText Then
                        targetCellValue = DataGridViewMain.Rows(rowIndex).Cells(DataGridViewMain.Columns.IndexOf(column)).Value
                        Exit For
                    End If
                Next
                ' 図面コピー時のバグ修正
                iRetc = InStr(targetCellValue, "@")
                ' The text after the first @ is compared with the document's external reference
                ' name: for "D1@Part1", iRetc is 3 and Right takes 8 - 3 = 5 characters, giving
                ' "Part1". On a match the entry is skipped, so the property keeps its value, or
                ' stays deleted when deletion is on.
                If Not iRetc <= 0 AndAlso
                        Microsoft.VisualBasic.Right(targetCellValue, Len(targetCellValue) - iRetc) = pDoc.GetExternalReferenceName Then
                    bFlgOK = False
                End If
                If bFlgOK Then
                    ' The target set is chosen case-insensitively: a field 3 of "c" or "C" writes
                    ' into the configuration, and anything else goes into the file-level set.
                    If UCase(strSpINI_CompAtt(3)) = "C" Then
                        ' Results are OR-ed together, so one non-zero result is enough to make the
                        ' call return False, even though every later entry is still written.
                        lgRet = lgRet Or swCustPropMgrConf.Add3(strValue, swCustomInfoType_e.swCustomInfoText, targetCellValue, 1)
                    Else
                        lgRet = lgRet Or swCustPropMgr.Add3(strValue, swCustomInfoType_e.swCustomInfoText, targetCellValue, 1)
                    End If
                    ' Marks the document as modified once a value has been written; nothing in
                    ' this method saves it.
                    If Not pDoc.GetSaveFlag Then pDoc.SetSaveFlag()
                End If
            Next entryIndex

            ' Any Add3 call that failed leaves lgRet non-zero. If no Add3 ran, lgRet is still 0
            ' and the function returns True.
            If lgRet <> 0 Then
                Return False
            End If

            swCustPropMgr = Nothing
            swCustPropMgrConf = Nothing

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' グリッドの幅の書き込みを行う
    ''' </summary>
    Private Sub GridWidth_Write()

        Dim iFileNo As Long
        Dim strOutput As String

        ' FreeFile picks an unused file number, and OpenMode.Output replaces any earlier
        ' GridWidth.txt, writing one width per line in column order.
        iFileNo = FreeFile()
        strOutput = My.Application.Info.DirectoryPath & "\GridWidth.txt"
        FileOpen(iFileNo, strOutput, OpenMode.Output)

        With Me.DataGridViewMain

            Dim lCol As Integer
            For lCol = 0 To .ColumnCount - 1
                ' Str puts a leading space before a non-negative number, so Str(120) gives " 120"
                ' and Trim leaves "120".
                PrintLine(iFileNo, Trim(Str(.Columns(lCol).Width)))
            Next
        End With
        FileClose(iFileNo)

    End Sub

    Private Sub ButtonSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSettings.Click

        ' The dialog opens only after the user confirms that grid edits may be lost; choosing No
        ' leaves everything as it is.
        If MessageBox.Show("編集中の内容は失われます。よろしいですか？", "プロパティ編集登録ツール", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
            ' The form is passed to OptionDialog's constructor, and the dialog runs modally, so
            ' this handler returns only after the dialog closes.
            Dim DlgSetting As New OptionDialog(Me) With {
                .StartPosition = FormStartPosition.CenterScreen
            }
            DlgSetting.ShowDialog()
        End If

    End Sub

    Private Sub ButtonExportAsCSV_Click(sender As Object, e As EventArgs) Handles ButtonExportAsCSV.Click
        Dim saveFileDialog As New SaveFileDialog()
        saveFileDialog.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*"
        saveFileDialog.Title = "プロパティ編集登録ツール - CSV出力"
        saveFileDialog.DefaultExt = "csv"

        If (saveFileDialog.ShowDialog() = DialogResult.OK) Then
            Dim filePath As String = saveFileDialog.FileName
            ' A name without a .csv extension gets one appended, checked case-insensitively:
            ' "props.txt" becomes "props.txt.csv", while "PROPS.CSV" is kept as it is.
            If Path.GetExtension(filePath).ToLower() <> ".csv" Then
                filePath = filePath & ".csv"
            End If

            ' The lock is checked before StreamWriter truncates the file, so a file held by
            ' another process is reported instead of raising an exception.
            If File.Exists(filePath) AndAlso Not IsFileWritable(filePath) Then
                MsgBox(
                    "同名のファイルが別のプロセスで使用されているため出力できません。",
                    MsgBoxStyle.Critical, "プロパティ編集登録ツール")
                Return
            End If

            ' Written as UTF-8 without a byte order mark, the same encoding the import reads with.
            Using writer As StreamWriter = New StreamWriter(filePath, False, New UTF8Encoding(False))
                Dim visibleColumnNames As List(Of String) = New List(Of String)()
                ' Column 0, the tick box, is never exported. Hidden columns are left out, except
                ' the file name and configuration name columns that the import's key modes look
                ' for.
                For Each column As DataGridViewColumn In DataGridViewMain.Columns.Cast(Of DataGridViewColumn)().Skip(1)
                    If column.Visible OrElse column.HeaderText = "ファイル名" OrElse column.HeaderText = "ｺﾝﾌｨｷﾞｭﾚｰｼｮﾝ名" Then
                        visibleColumnNames.Add(column.HeaderText)
                    End If
                Next

                writer.WriteLine(String.Join(",", visibleColumnNames))

                Dim rowNumber = 1
                For Each row As DataGridViewRow In DataGridViewMain.Rows
                    ' The grid's blank entry row is not exported and does not use up a number.
                    If row.IsNewRow Then
                        Continue For
                    End If
                    Dim visibleCells = New List(Of String)()
                    ' The running number starts at 1 and takes the place of column 1's value,
                    ' which is why the cell loop skips two cells while the header loop skipped
                    ' one.
                    visibleCells.Add(rowNumber.ToString())

                    For Each cell As DataGridViewCell In row.Cells.Cast(Of DataGridViewCell)().Skip(2)
                        If cell.OwningColumn.Visible OrElse cell.OwningColumn.HeaderText = "ファイル名" OrElse cell.OwningColumn.HeaderText = "ｺﾝﾌｨｷﾞｭﾚｰｼｮﾝ名" Then
                            Dim text As String = If(cell.Value IsNot Nothing, cell.Value.ToString(), "")
                            ' A value holding a comma or a double quote is quoted, its quotes
                            ' doubled, as the CSV import reads it.
                            If text.Contains(",") OrElse text.Contains("""") Then text = """" & text.Replace("""", """""") & """"
                            visibleCells.Add(text)
                        End If
                    Next

                    writer.WriteLine(String.Join(",", visibleCells))
                    rowNumber += 1
                Next
            End Using

            MessageBox.Show("CSVファイルが保存されました: " & filePath, "プロパティ編集登録ツール", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Copies values from a CSV file into matching grid rows. The header line is turned into one
    ''' grid column index per CSV field; then each data line is tested against every grid row and
    ''' written into the property columns of the rows it matches.
    ''' </summary>
    Private Sub ButtonLoadCSV_Click(sender As Object, e As EventArgs) Handles ButtonLoadCSV.Click
        Dim openFileDialog As New OpenFileDialog()
        openFileDialog.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*"
        openFileDialog.Title = "プロパティ編集登録ツール - CSV読込み"

        If openFileDialog.ShowDialog() = DialogResult.OK Then
            Dim csvPath As String = openFileDialog.FileName

            Dim r As Integer, c As Integer
            Dim strLine As String, strTarget As Object, strSp As Object, iColumnLength As Integer, iCSVDataContent As Object
            Dim columnIndexes() As Integer
            Dim csvHeaderArray As Object
            Dim keyIndex As Integer
            Dim headerText As String

            ' Shared for writing, so a CSV file that another program holds open can still be read.
            Using swReader = New StreamReader(New FileStream(csvPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), New UTF8Encoding(False))

                strLine = swReader.ReadLine()
                ' An empty file or an empty first line ends the import before anything changes;
                ' ReadLine returns Nothing at the end of the file, and Nothing compares equal to
                ' "" in Visual Basic.
                If strLine = "" Then Exit Sub


                ' -1 means the key column has not been found yet.
                keyIndex = -1


                ' Quoted fields are flattened before splitting. The line is cut at each double
                ' quote; pieces that start or end with a comma lie between fields and are kept as
                ' they are, and commas in every other piece become ??? so that Split leaves them
                ' alone. For 1,"A,B",x the pieces are "1,", "A,B" and ",x", giving 1,A???B,x; ???
                ' is turned back into a comma wherever a field is used.
                If InStr(strLine, """") > 0 Then
                    strSp = Split(strLine, """")
                    For c = 0 To UBound(strSp)
                        If Microsoft.VisualBasic.Right(strSp(c), 1) = "," Or Microsoft.VisualBasic.Left(strSp(c), 1) = "," Then
                        Else
                            strSp(c) = Replace(strSp(c), ",", "???")
                        End If
                    Next
                    strLine = ""
                    For c = 0 To UBound(strSp)
                        ' Empty pieces come from adjacent quotes or from a quote at either end of
                        ' the line; each one except the last puts one literal quote back.
                        If strSp(c) <> "" Then
                            strLine = strLine & strSp(c)
                        Else
                            If Not (c = UBound(strSp)) Then strLine = strLine & """"
                        End If
                    Next
                End If


                ' The number of header fields fixes how many fields are read from every data line.
                strTarget = Split(strLine, ",")
                iColumnLength = UBound(strTarget) + 1

                ' Split yields a String array, so this cast succeeds and the key check below can
                ' use LINQ on it.
                Dim csvHeaders As IEnumerable(Of String) = TryCast(strTarget, IEnumerable(Of String))

                Dim keyArray As System.Collections.Generic.List(Of String) = New Generic.List(Of String)
                Const CSVIN_TYPE_1 As String = "0"
                Const CSVIN_TYPE_2 As String = "1"
                Const CSVIN_TYPE_3 As String = "2"

                ' Mode "0" keys on the file name, "1" on the file name plus configuration name,
                ' and "2" on the header named by G_INI_CSVIN_KEY. Any other mode leaves the list
                ' empty, so All returns True and the import goes on, but MatchDataGridViewRow then
                ' matches no row.
                Select Case G_INI_CSVIN_TYPE
                    Case CSVIN_TYPE_1
                        keyArray.Add("ファイル名")
                    Case CSVIN_TYPE_2
                        keyArray.Add("ファイル名")
                        keyArray.Add("ｺﾝﾌｨｷﾞｭﾚｰｼｮﾝ名")
                    Case CSVIN_TYPE_3
                        keyArray.Add(G_INI_CSVIN_KEY)
                    Case Else
                End Select

                ' Key headers are compared with the raw header fields, before ??? is turned back
                ' into commas.
                If Not keyArray.All(Function(key) csvHeaders.Contains(key)) Then
                    MsgBox("キー項目名が見つかりません。",
                           MsgBoxStyle.Critical, "プロパティ編集登録ツール")
                    Exit Sub
                End If


                headerText = ""

                ' For each CSV field, columnIndexes holds the grid column it fills, or -1 when no
                ' grid column from index 1 on has that header.
                ReDim columnIndexes(UBound(strTarget))
                For c = 0 To UBound(strTarget)
                    columnIndexes(c) = -1
                    If InStr(strTarget(c), "???") > 0 Then
                        strSp = Replace(strTarget(c), "???", ",")
                    Else
                        strSp = strTarget(c)
                    End If
                    For iColumnCount = 1 To DataGridViewMain.ColumnCount - 1
                        ' AndAlso binds tighter than OrElse, so a header maps either by equal
                        ' header text or, for the repeated ⇒(評価値) header, to the grid column right
                        ' after the first column headed like the preceding CSV field: after a CSV
                        ' field "Weight", it maps to the column that follows the grid's "Weight"
                        ' column.
                        If strSp = DataGridViewMain.Columns(iColumnCount).HeaderText AndAlso strSp <> "⇒(評価値)" OrElse
                                strSp = "⇒(評価値)" AndAlso headerText = DataGridViewMain.Columns(iColumnCount - 1).HeaderText Then
                            columnIndexes(c) = iColumnCount
                            Exit For
                        End If
                    Next
                    ' The restored header is kept as the predecessor for the next field's ⇒(評価値)
                    ' lookup.
                    headerText = strSp
                Next

                csvHeaderArray = strTarget

                Do Until swReader.EndOfStream


                    strLine = swReader.ReadLine()
                    ' Blank lines are skipped and match nothing.
                    If strLine <> "" Then


                        If InStr(strLine, """") > 0 Then
                            strSp = Split(strLine, """")
                            For c = 0 To UBound(strSp)
                                If Microsoft.VisualBasic.Right(strSp(c), 1) = "," Or Microsoft.VisualBasic.Left(strSp(c), 1) = "," Then
                                Else
                                    strSp(c) = Replace(strSp(c), ",", "???")
                                End If
                            Next
                            strLine = ""
                            For c = 0 To UBound(strSp)
                                If strSp(c) <> "" Then
                                    strLine = strLine & strSp(c)
                                Else
                                    If Not (c = UBound(strSp)) Then strLine = strLine & """"
                                End If
                            Next
                        End If



                        ' When G_INI_CSVIN_KEY is set, its position is looked up in the header,
                        ' with commas restored; otherwise the key is taken to be field 1. Only
                        ' mode "2" uses keyIndex for matching, yet a set key that the header lacks
                        ' stops the import in every mode.
                        If G_INI_CSVIN_KEY <> "" Then
                            For c = 0 To UBound(csvHeaderArray)
                                If InStr(csvHeaderArray(c), "???") > 0 Then
                                    strSp = Replace(csvHeaderArray(c), "???", ",")
                                Else
                                    strSp = csvHeaderArray(c)
                                End If
                                If G_INI_CSVIN_KEY = strSp Then
                                    keyIndex = c
                                    Exit For
                                End If
                            Next
                        Else
                            keyIndex = 1
                        End If

                        ' The header searched is the same for every line, so this exit happens on
                        ' the first non-empty data line, before any cell is changed.
                        If keyIndex = -1 Then
                            MsgBox("CSVファイルに、キー項目名が見つかりません。", MsgBoxStyle.Critical, "プロパティ編集登録ツール")
                            Exit Sub
                        End If

                        strTarget = Split(strLine, ",")

                        ' Every grid row is tested, so one CSV line can fill several rows, for
                        ' example every row with the same file name in mode "0".
                        For r = 0 To DataGridViewMain.RowCount - 1
                            If MatchDataGridViewRow(keyIndex, strTarget, columnIndexes, DataGridViewMain.Rows(r), csvHeaderArray) Then
                                For c = 0 To (iColumnLength - 1)
                                    ' A data line shorter than the header supplies empty values
                                    ' for the missing fields: with three header fields and the
                                    ' line "1,A", field 2 reads as "".
                                    iCSVDataContent = If(UBound(strTarget) < c, "", strTarget(c))
                                    ' Only grid columns from index 6 on are written; fields that
                                    ' map to lower columns or to -1 are ignored.
                                    If columnIndexes(c) >= 6 Then
                                        If InStr(iCSVDataContent, "???") > 0 Then
                                            strSp = Replace(iCSVDataContent, "???", ",")
                                        Else
                                            strSp = iCSVDataContent
                                        End If
                                        ' Cells of columns for which ColumnNameIsForEvaluatedValue
                                        ' returns True are cleared instead of being filled from
                                        ' the file.
                                        If ColumnNameIsForEvaluatedValue(DataGridViewMain.Columns(columnIndexes(c)).Name) Then
                                            DataGridViewMain.Rows(r).Cells(columnIndexes(c)).Value = ""
                                        ElseIf ShouldRefreshOnlyBlankCell AndAlso Trim(DataGridViewMain.Rows(r).Cells(columnIndexes(c)).Value) <> "" Then
                                            ' Do nothing.
                                        Else
                                            ' セル毎に処理を行う
                                            Dim targetCell = DataGridViewMain.Rows(r).Cells(columnIndexes(c))
                                            ' A combo box cell takes only a value that equals one
                                            ' of its items; any other value, including one that
                                            ' differs only in case, empties the cell.
                                            If TypeOf targetCell Is DataGridViewComboBoxCell Then
                                                ' セルはコンボボックス
                                                Dim cbCell As DataGridViewComboBoxCell = CType(targetCell, DataGridViewComboBoxCell)
                                                If cbCell.Items.Contains(strSp) Then
                                                    cbCell.Value = strSp
                                                Else
                                                    cbCell.Value = String.Empty
                                                End If
                                            Else
                                                ' セルは他のタイプ
                                                targetCell.Value = strSp
                                            End If
                                        End If
                                    End If
                                Next c
                            End If
                        Next r
                    End If
                Loop
            End Using
        End If

    End Sub

    Private Function GetIndexByKey(key As String, target As Object) As Integer
        Dim matchIndex As Integer
        Dim valueOfKey As String
        For c = 0 To UBound(target)
            If InStr(target(c), "???") > 0 Then
                valueOfKey = Replace(target(c), "???", ",")
            Else
                valueOfKey = target(c)
            End If
            If key = valueOfKey Then
                matchIndex = c
                Exit For
            End If
        Next
        Return matchIndex
    End Function

    ''' <summary>
    ''' Decides whether a CSV data row belongs to a grid row, using the key mode in
    ''' G_INI_CSVIN_TYPE. Rows too short to hold the key field never match, nor does any row
    ''' when the custom key's CSV column maps to no grid column.
    ''' </summary>
    Private Function MatchDataGridViewRow(keyIndex As Integer, csvDataRowArray() As String, targetColumnIndexes() As Integer, dataGridViewRow As DataGridViewRow, csvHeaderArray As Object) As Boolean
        Const CSVIN_TYPE_FILE_NAME = "0"
        Const CSVIN_TYPE_FILE_NAME_AND_CONFIGURATION_NAME = "1"
        Const CSVIN_TYPE_CUSTOM_KEY = "2"

        Select Case G_INI_CSVIN_TYPE
            Case CSVIN_TYPE_FILE_NAME
                ' In modes "0" and "1" the header check in ButtonLoadCSV_Click has already ensured
                ' that these headers exist, so these indexes are not -1. Names in these modes are
                ' compared trimmed and case-insensitively.
                Dim fileNameIndex = MatchCSVIndexByHeaderText(csvHeaderArray, "ファイル名")
                If fileNameIndex > UBound(csvDataRowArray) Then
                    Return False
                Else
                    Return MatchDataGridViewValueByHeaderText(dataGridViewRow, "ファイル名", csvDataRowArray(fileNameIndex))
                End If
            Case CSVIN_TYPE_FILE_NAME_AND_CONFIGURATION_NAME
                Dim fileNameIndex = MatchCSVIndexByHeaderText(csvHeaderArray, "ファイル名")
                Dim configIndex = MatchCSVIndexByHeaderText(csvHeaderArray, "ｺﾝﾌｨｷﾞｭﾚｰｼｮﾝ名")
                If fileNameIndex > UBound(csvDataRowArray) OrElse configIndex > UBound(csvDataRowArray) Then
                    Return False
                Else
                    Return MatchDataGridViewValueByHeaderText(dataGridViewRow, "ファイル名", csvDataRowArray(fileNameIndex)) AndAlso
                            MatchDataGridViewValueByHeaderText(dataGridViewRow, "ｺﾝﾌｨｷﾞｭﾚｰｼｮﾝ名", csvDataRowArray(configIndex))
                End If
            Case CSVIN_TYPE_CUSTOM_KEY
                If keyIndex > UBound(csvDataRowArray) OrElse
                        keyIndex > UBound(targetColumnIndexes) OrElse targetColumnIndexes(keyIndex) = -1 Then
                    Return False
                Else
                    ' Mode "2" compares trimmed text, case-sensitively, with the grid cell in the
                    ' column the key header maps to.
                    Return Trim(csvDataRowArray(keyIndex)) = Trim(dataGridViewRow.Cells(targetColumnIndexes(keyIndex)).Value)
                End If
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Body cells and header cells get the same font, set at load on top of the designer settings.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DataGridViewMain.DefaultCellStyle.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!)
        DataGridViewMain.ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!)
    End Sub

    ''' <summary>
    ''' Uses the first cell whose column header matches, comparing trimmed upper-cased text, so "
    ''' part1 " matches "PART1". Returns False when no column has that header.
    ''' </summary>
    Private Function MatchDataGridViewValueByHeaderText(targetRow As DataGridViewRow, targetHeaderText As String, text As String) As Boolean
        For Each cell As DataGridViewCell In targetRow.Cells
            If targetRow.DataGridView.Columns(cell.ColumnIndex).HeaderText = targetHeaderText Then
                Return Trim(cell.Value.ToString()).ToUpper() = Trim(text).ToUpper()
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Exact, case-sensitive comparison against each header field; -1 means the header is absent.
    ''' </summary>
    Private Function MatchCSVIndexByHeaderText(targetRow As Object, targetHeaderText As String) As Integer
        For iCSVHeaderCount = 0 To UBound(targetRow)
            If targetRow(iCSVHeaderCount) = targetHeaderText Then
                Return iCSVHeaderCount
            End If
        Next iCSVHeaderCount
        Return -1
    End Function


    ''' <summary>
    ''' Passes the flag straight to mdlStart.RefreshDataGridViewMain; ButtonRefresh_Click calls this
    ''' with True after an update.
    ''' </summary>
    Public Sub RefreshDisplay(ByVal evaluateRowShouldBeBlank As Boolean)

        mdlStart.RefreshDataGridViewMain(Me, evaluateRowShouldBeBlank)

    End Sub

    ''' <summary>
    ''' Ticking edited rows lets ButtonRefresh_Click, which handles ticked rows only, pick them up
    ''' without a separate click on the tick box.
    ''' </summary>
    Private Sub DataGridViewMain_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewMain.CellEndEdit
        ' チェックボックス以外の列が編集された場合、自動でチェックを行う
        If (e.ColumnIndex <> 0) Then
            Me.DataGridViewMain.Rows(e.RowIndex).Cells(0).Value = True
        End If
    End Sub

    ''' <summary>
    ''' Widths are saved on every close, each time overwriting the previous file.
    ''' </summary>
    Private Sub MainForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        GridWidth_Write()
    End Sub
End Class
