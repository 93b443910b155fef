''' <summary>
''' Refreshes the main form's grid by splitting the global command string g_strCmnd on "???",
''' loading settings from its first three parts through subGetData, and only then passing the form
''' and the blank-row flag to subSetForm.
''' </summary>
Module mdlStart
    Public Sub RefreshDataGridViewMain(
        ByVal mainForm As MainForm,
        ByVal evaluateRowShouldBeBlank As Boolean
    )

        Try

            System.Windows.Forms.Cursor.Current =
                System.Windows.Forms.Cursors.WaitCursor

            ' ダイアログ起動時に引数で受け取ったコマンドラインをパースし、事前準備を行う
            '********************************
            Dim strCmndArr() As String = Split(
                g_strCmnd,
                "???"
            )
            '********************************

            ' データ[シート名]から設定を読み込む
            If subGetData(strCmndArr(0), strCmndArr(1), strCmndArr(2)) = False Then
                ' A False from subGetData ends the refresh here, so subSetForm never runs on
                ' unloaded settings.
                Exit Sub
            End If

            '####################################################################
            ' -フォーム設定
            ' -数量入力時以外は、このサブルーチンに来る
            Call subSetForm(
                mainForm,
                evaluateRowShouldBeBlank
            )
            '####################################################################
        Catch ex As Exception
            ' This also catches a command string with fewer than three "???"-separated parts,
            ' since indexing strCmndArr(2) then throws.
            MsgBox(
                ex.Message,
                MsgBoxStyle.Critical,
                "プロパティ編集登録ツール"
            )
        End Try


    End Sub

End Module
