' Reads the tool's ini settings, walks the active SolidWorks document (and, for an assembly, its
' component tree), and turns custom property values into rows for the main form's DataGridView.
' subGetData and subSetForm rely on the settings that TryGetIniData loads into the G_INI_* fields
' and G_DISPLAY_PROPERTY. subGetData rebuilds G_INI_COMPATT, a list of comma-separated column
' definitions, and collects kept components depth-first into G_Comps and G_LEVEL through
' SetupCompChild. It then derives per-column arrays and G_TITLE, and has fncGetVFData write one
' "??"-separated string per component into G_OUTDATA. subSetForm reads G_TITLE, G_OUTDATA and
' G_LEVEL to build the grid's columns and rows. All steps share module-level state, notably
' SldDoc2, which must point at the document whose feature tree or properties are being read.
Option Explicit On
Imports System.IO
Imports System.Windows.Forms
Imports System.Text
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Module mdlproperty

    ''' <summary>
    ''' TryGetIniData joins this name to the application folder, so the settings file always sits
    ''' beside the executable.
    ''' </summary>
    Public Const G_ININAME_PROP As String = "BrinoNix.ini"    'iniファイル名

    Public Const D_INI_GETATTSW As String = "GetAttSW"
    Public Const D_INI_GETATT_KEY As String = "GetAtt"          '情報の取得方法
    ''' <summary>
    ''' Compared as text, so only the exact strings "0" to "3" pick a mode; any other text takes the
    ''' document branch in subGetData but adds no columns there.
    ''' </summary>
    Public G_INI_GETATT As String                               '情報の取得方法

    Public Const D_INI_COMPATT As String = "CompAtt"
    Public Const D_INI_COMPATT_KEY As String = "CompAtt"        'アセンブリ内の各部品に付加すべきファイルプロパティ
    ''' <summary>
    ''' Each entry holds seven comma-separated fields: title flag, property name, display name, type
    ''' U or C, source SYS, SW or NUM, a Unique marker or list file path, and a flag that subSetForm
    ''' treats as read-only when "0". Readers index fields 0 to 6, so every entry needs all seven.
    ''' </summary>
    Public G_INI_COMPATT() As String                            'アセンブリ内の各部品に付加すべきファイルプロパティ

    Public Const D_INI_JYOGAI As String = "Jyogai"
    Public Const D_INI_DISPLAY As String = "Display"
    Public Const D_INI_CSV_READING As String = "CSVReading"
    ''' <summary>
    ''' Each flag excludes matching components in SetupCompChild only when it is exactly "1"; an
    ''' excluded component's whole subtree is left out with it.
    ''' </summary>
    Public G_INI_ENVELOPE As String     'エンベロープ部品を除外する
    Public G_INI_BUHINHYO As String     '部品表除外をする
    Public G_INI_HIDE As String         '非表示部品を除外する

    Public Const D_INI_SYSTEM As String = "SystemData"
    ''' <summary>
    ''' A value of 0 hides a column: index 0 the level column, 1 to 3 the fixed data columns, 4
    ''' every evaluated-value column.
    ''' </summary>
    Public G_INI_SYSTEM() As Integer                            '0:レベル 1:ファイル名 2:フォルダ名 3:コンフィギュレーション名 4:評価値 の表示
    Public Const D_INI_STATUS As String = "Status1"
    Public Const D_INI_COMBOERR As String = "ComboErr"

    ''' <summary>
    ''' "0" shows every row; any other value makes SetSameNameVisibility hide later rows with the
    ''' same file and configuration.
    ''' </summary>
    Public G_INI_SAMENAME As String '同一名称

    Public G_INI_COMBOERR As String 'コンボボックスエラー表示制御

    Public G_INI_CSVIN_TYPE As String
    Public G_INI_CSVIN_KEY As String
    Public Const D_INI_CSVIN_TYPE As String = "読込みキー項目"
    Public Const D_INI_CSVIN_KEY As String = "CSV読込みプロパティ項目名"
    Public Const D_INI_ONLY_BLANK_PROP As String = "空白のプロパティ値のみ更新"

    ''' <summary>
    ''' The valid CompAtt entries from the ini in key order; in mode "0" they become the property
    ''' columns after the fixed three.
    ''' </summary>
    Public G_DISPLAY_PROPERTY As List(Of String)
    ''' <summary>
    ''' These names are matched against field 1 of SYS definitions in fncGetVFData and used as keys
    ''' in the SystemData section.
    ''' </summary>
    Public Const ITEM_NAME_FILE As String = "ファイル名"
    Public Const ITEM_NAME_FOLDER As String = "フォルダ名"
    Public Const ITEM_NAME_CONFIG As String = "コンフィギュレーション名"
    Public Const ITEM_NAME_CONFIG_FOR_ONLY_HEADERTEXT As String = "ｺﾝﾌｨｷﾞｭﾚｰｼｮﾝ名"

    ''' <summary>
    ''' The three fixed SYS definitions from InitializeCOMPATT; every definition after them expands
    ''' to two grid columns, raw text then evaluated value.
    ''' </summary>
    Public Const FIXED_COLUMN_COUNT As Integer = 3
    ''' <summary>
    ''' Appended to an evaluated column's name so it differs from its raw column, and used alone as
    ''' that column's header text.
    ''' </summary>
    Public Const EVALUATED_VALUE_COLUMN_NAME As String = "⇒(評価値)"

    ''' <summary>
    ''' SetupPropertyName gives U to properties from the file-level manager and C to properties from
    ''' a named configuration.
    ''' </summary>
    Public Const PROP_TYPE_TEXT_USER As String = "U"
    Public Const PROP_TYPE_TEXT_CONFIG As String = "C"

    ''' <summary>
    ''' One slot per row: slot 0 is the top document and slot i + 1 is G_Comps(i). Each field is
    ''' written with a "??" in front, so readers either drop the first two characters or add 1 to
    ''' the column index; a slot merged away by quantity counting becomes "".
    ''' </summary>
    Public G_OUTDATA() As String             '取得したプロパティ
    ''' <summary>
    ''' Display names joined by "??" with no leading separator, so after Split the index equals the
    ''' column index.
    ''' </summary>
    Public G_TITLE As String                    '初期状態テーブルタイトル部
    '-------------------------------------------------------------------
    Public G_Item As String             'Bom List
    Public G_EditCHK As Boolean = False             'Bom List
    ''' <param name="CnfN">
    ''' アクティブドキュメントのコンフィギュレーション名
    ''' </param>
    Function subGetData(ByRef FileN As String, ByRef Rev As String, ByRef CnfN As String) As Boolean
        'プロパティ確定

        'Sw初期設定
        SldDoc = Ckit.swApplication.ActiveDoc
        ' Every call rebuilds columns, the component list and the rows from the active document.
        ' swConfig is its active configuration, whose root component starts the walk and whose
        ' name labels the top row. CnfN only chooses which configuration's properties become
        ' columns for the top document in modes 2 and 3.
        swConfig = SldDoc.GetActiveConfiguration

        'Configuration取得
        VCName = Nothing
        VCName = SldDoc.GetConfigurationNames

        'iniファイルから必須項目を設定するため初期値を格納しておく
        InitializeCOMPATT()

        ' G_INI_GETATT
        ' 0: iniファイルの設定
        ' 1: ファイルプロパティ
        ' 2: コンフィギュレーションプロパティ
        ' 3: 1と2の複合
        '
        If G_INI_GETATT = "0" Then
            ' 設定読み込み
            SetupPropertyByIni()
        Else
            ' プロパティ数分列追加
            SetupPropertyNames(SldDoc, CnfN)

        End If

        ' Slot 0 of G_OUTDATA and G_LEVEL is kept for the top document. SetupCompChild appends one
        ' slot per kept component after it, in the same order it adds to G_Comps.
        ReDim G_OUTDATA(0)
        ReDim G_LEVEL(0)
        G_Comps = New List(Of Component2)       'Bom List
        G_NUMIDX = 0

        'データ取得
        SldDoc2 = SldDoc
        ' SldDoc2 has to be the top document at this point, because SetupCompChild orders the
        ' root's children by reading SldDoc2's feature tree through subSetJun.
        RootComponent = swConfig.GetRootComponent

        ' Only a path ending in .SLDASM, checked case-insensitively, is walked; any other document
        ' keeps just slot 0.
        If UCase(Right(SldDoc.GetPathName, 7)) = ".SLDASM" Then
            'アセンブリ
            If CObj(SldDoc).GetLightWeightComponentCount > 0 Then
                ' Answering No skips the walk entirely, so the grid shows only the top assembly
                ' row.
                If MsgBox("対象アセンブリはライトウェイト構成部品を含んでいます。解除して処理を続行しますか？", vbYesNo, "プロパティ編集登録ツール") = vbYes Then
                    Call CObj(SldDoc).ResolveAllLightWeightComponents(False)
                    SetupCompChild(RootComponent, 1)
                End If
            Else
                SetupCompChild(RootComponent, 1)
            End If
        End If

        ' In the document modes each collected component also adds its property names, so the
        ' columns are the union over the whole tree. SetupPropertyName drops repeats that have the
        ' same name and type.
        If G_INI_GETATT <> "0" Then
            For Each swComp As Component2 In G_Comps
                SetupPropertyNames(swComp.GetModelDoc2, swComp.ReferencedConfiguration)
            Next
        End If

        '初期状態表示部
        Dim Cnt As Int16
        ' With five definitions this gives 3 + (5 - 3) * 2 = 7 columns. ReDim sizes each array to
        ' columnCount, one element more than the loop fills. fncGetVFData also walks that last
        ' element, which adds an empty trailing field to every row.
        Dim columnCount As Integer = FIXED_COLUMN_COUNT + (G_INI_COMPATT.Length - FIXED_COLUMN_COUNT) * 2
        ReDim strAttcombination(columnCount)
        ReDim strAttName(columnCount)
        ReDim strname(columnCount)
        ReDim strAttType(columnCount)
        ReDim strAttGetS(columnCount)
        ReDim strUnique(columnCount)
        ReDim strVisible(columnCount)
        ReDim isEvaluatedValueColumn(columnCount)
        G_NUMFLAG = False

        For Cnt = 0 To columnCount - 1
            ' Maps a column back to its definition. Below 3 the index is unchanged; after that two
            ' columns share one entry, so Cnt 3 and 4 give 3, and Cnt 5 and 6 give 4.
            Dim compAttIndex = If(FIXED_COLUMN_COUNT > Cnt, Cnt, FIXED_COLUMN_COUNT + (Cnt - FIXED_COLUMN_COUNT) \ 2)
            strSpINI_CompAtt = Split(G_INI_COMPATT(compAttIndex), ",")
            strAttcombination(Cnt) = strSpINI_CompAtt(0)
            strAttName(Cnt) = strSpINI_CompAtt(1)
            ' Type and source are upper-cased, so the ini may write them in any case; the names in
            ' fields 1 and 2 are kept as written.
            strAttType(Cnt) = UCase(strSpINI_CompAtt(3))
            strAttGetS(Cnt) = UCase(strSpINI_CompAtt(4))
            If strAttGetS(Cnt) = "SW" Then
                ' The suffix gives a file property and a configuration property with the same name
                ' distinct titles; any type other than U is labelled (C) here.
                strname(Cnt) = strSpINI_CompAtt(2) & If(strAttType(Cnt) = PROP_TYPE_TEXT_USER, "(U)", "(C)")
            Else
                strname(Cnt) = strSpINI_CompAtt(2)
            End If
            ' Field 5 sets G_UNIIDX in fncGetVFData and names a combo list file in subSetForm.
            strUnique(Cnt) = strSpINI_CompAtt(5)
            strVisible(Cnt) = strSpINI_CompAtt(6)
            isEvaluatedValueColumn(Cnt) = IndexIsEvaluatedValueColumn(Cnt)
            ' A NUM column anywhere turns on quantity merging in fncGetVFData.
            If strAttGetS(Cnt) = "NUM" Then G_NUMFLAG = True
            ' Definitions whose first field is 1 are left out of G_TITLE; the string field is
            ' converted to a number for this comparison.
            If strAttcombination(Cnt) <> 1 Then
                If Cnt = 0 Then
                    G_TITLE = strname(Cnt)
                Else
                    G_TITLE = G_TITLE & "??" & strname(Cnt)
                End If
            End If
        Next Cnt
        'データを取得
        SldDoc2 = SldDoc
        ' The top document fills slot 0 at level 0 under the active configuration's name.
        Call fncGetVFData(0, 0, SldDoc2, swConfig.Name)
        For i As Integer = 0 To G_Comps.Count - 1
            SldDoc2 = G_Comps(i).GetModelDoc
            ' G_Comps(i) fills slot i + 1 with the level recorded for that slot, matching the
            ' order in which SetupCompChild appended them.
            Call fncGetVFData(i + 1, G_LEVEL(i + 1), G_Comps(i).GetModelDoc, G_Comps(i).ReferencedConfiguration)
        Next i
        SldDoc = Nothing
        SldDoc2 = Nothing

        ' No path sets False; a failure in the calls above leaves the function as an exception.
        subGetData = True

    End Function

    ''' <summary>
    ''' Mode "1" adds file properties, "2" configuration properties, "3" both. Any other value, or
    ''' a component whose document is not loaded, adds nothing.
    ''' </summary>
    Private Sub SetupPropertyNames(ByVal doc As ModelDoc2, ByVal configName As String)
        If doc Is Nothing Then Exit Sub
        ' Mode 3 runs both branches with file properties first, so a document's file-property
        ' columns come before its configuration-property columns.
        If G_INI_GETATT = "1" OrElse G_INI_GETATT = "3" Then
            SetupPropertyName(doc, "")
        End If
        If G_INI_GETATT = "2" OrElse G_INI_GETATT = "3" Then
            SetupPropertyName(doc, configName)
        End If
    End Sub

    ''' <summary>
    ''' In mode 0, copies the ini list after the three fixed entries one slot at a time; with an
    ''' empty list G_INI_COMPATT keeps only the fixed three.
    ''' </summary>
    Private Sub SetupPropertyByIni()
        For i As Integer = 0 To G_DISPLAY_PROPERTY.Count - 1
            ReDim Preserve G_INI_COMPATT(i + FIXED_COLUMN_COUNT)
            G_INI_COMPATT(i + FIXED_COLUMN_COUNT) = G_DISPLAY_PROPERTY(i)
        Next
    End Sub

    ''' <summary>
    ''' ドキュメントのプロパティ名を付与すべきプロパティに追加する
    ''' </summary>
    ''' <param name="doc">対象ドキュメント</param>
    ''' <param name="configName">コンフィギュレーション名(空白の場合ファイルプロパティ)</param>
    Private Sub SetupPropertyName(ByVal doc As ModelDoc2, ByVal configName As String)
        Dim idx As Int16
        Dim idx2 As Int16
        Dim propCount As Integer
        Dim lastIdx As Integer
        Dim propNames As Object
        Dim newAtt As String
        Dim exists As Boolean
        ' An empty configuration name selects the file-level property manager and type U; any
        ' other name gives type C.
        Dim propType As String = If(configName = "", PROP_TYPE_TEXT_USER, PROP_TYPE_TEXT_CONFIG)

        lastIdx = UBound(G_INI_COMPATT)
        propNames = doc.Extension.CustomPropertyManager(configName).GetNames
        propCount = doc.Extension.CustomPropertyManager(configName).Count
        If propCount > 0 Then
            For idx = 0 To propCount - 1
                ' UNIT_OF_MEASURE never becomes a column.
                If Not propNames(idx) = "UNIT_OF_MEASURE" Then
                    ' A new definition is shown in the title (flag 0), read from SolidWorks, has
                    ' no Unique marker or list file, and is editable (flag 1). For example, a
                    ' configuration property 材質 gives "0,材質,材質,C,SW,,1".
                    newAtt = "0," & propNames(idx) & "," & propNames(idx) & "," & propType & ",SW,,1"
                    exists = False
                    ' The check scans every entry, the fixed ones included, and compares only name
                    ' and type. 材質 as a file property and as a configuration property both get
                    ' entries, but the same name met again in another component does not.
                    For idx2 = 0 To UBound(G_INI_COMPATT)
                        strSpINI_CompAtt = Split(G_INI_COMPATT(idx2), ",")
                        If strSpINI_CompAtt(1) = propNames(idx) And strSpINI_CompAtt(3) = propType Then
                            exists = True
                            Exit For
                        End If
                    Next
                    If Not exists Then
                        lastIdx = lastIdx + 1
                        ' The array grows by one for each new name, so entries land in the order
                        ' they are found.
                        ReDim Preserve G_INI_COMPATT(lastIdx)
                        G_INI_COMPATT(lastIdx) = newAtt
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' True for every second column after the fixed ones. Index 3 gives 1 (raw), 4 gives 2
    ''' (evaluated), 5 gives 3 (raw) and 6 gives 4 (evaluated); indexes below 3 give 0 or less and
    ''' never count as evaluated.
    ''' </summary>
    Private Function IndexIsEvaluatedValueColumn(ByVal currentColumnIndex As Integer) As Boolean
        Dim evaluatedIndex As Integer = currentColumnIndex - FIXED_COLUMN_COUNT + 1
        Return evaluatedIndex > 0 And evaluatedIndex Mod 2 = 0
    End Function

    '-------------------------------------------------------------------
    'BOMツリー情報
    Public G_Comps As List(Of SolidWorks.Interop.sldworks.Component2)

    '-------------------------------------------------------------------
    'プロパティ名 設定画面
    Public TopModel As ModelDoc2    '編集するModel
    ''' <summary>
    ''' The document subGetData reads; it is cleared when subGetData finishes.
    ''' </summary>
    Private SldDoc As ModelDoc2

    ''' <summary>
    ''' Active configuration of SldDoc. fncGetVFData declares a local with the same name, which
    ''' hides this field inside that method.
    ''' </summary>
    Private swConfig As Configuration

    Private RootComponent As Object
    ''' <summary>
    ''' The document whose feature tree subSetJun and subjun read and whose properties fncGetVFData
    ''' reads. Callers set it before those calls, and SetupCompChild clears it after each child.
    ''' </summary>
    Private SldDoc2 As ModelDoc2
    Private VCName As Object

    ''' <summary>
    ''' Per-column data derived from G_INI_COMPATT in subGetData. Each array is indexed by column
    ''' number and is one element longer than the column count.
    ''' </summary>
    Private strAttcombination() As String
    Private strAttName() As String
    Private strname() As String
    Private strAttType() As String
    Private strAttGetS() As String
    Private strUnique() As String
    Private strVisible() As String
    ''' <summary>
    ''' Scratch result of splitting one definition. subGetData and SetupPropertyName both reuse it,
    ''' so it holds whatever was split last.
    ''' </summary>
    Public strSpINI_CompAtt() As String             '部品に付与するプロパティ
    Private isEvaluatedValueColumn() As Boolean
    Private G_NUMFLAG As Boolean
    ''' <summary>
    ''' Index of the count field in a row split on "??" with its leading empty element kept, hence
    ''' the column index plus one; 0 means the row had no NUM column.
    ''' </summary>
    Private G_NUMIDX As Int16                       '数量項目idx
    ''' <summary>
    ''' The first column whose field 5 is exactly Unique, stored as text. Expressions such as
    ''' G_UNIIDX + 1 convert it to a number, and with the default definitions it is "0", the
    ''' file-name column.
    ''' </summary>
    Private G_UNIIDX As String                      'Unique項目idx
    ''' <summary>
    ''' Tree depth of each G_OUTDATA slot: 0 for the top document, 1 for its direct children, and so
    ''' on.
    ''' </summary>
    Private G_LEVEL() As Integer

    ''' <summary>
    ''' subSetForm takes this from the first filled row's Unique column, before the indentation is
    ''' added.
    ''' </summary>
    Public G_UNIQUE As String                       'Uniqueな項目の抽出（シート名に使用）

    ''' <summary>
    ''' Set by TryGetIniData to the ini file next to the executable.
    ''' </summary>
    Public strINIPath As String

    Private CompAttCount As Int16
    ''' <summary>
    ''' Holds the ini text "1" or "0"; subSetForm uses it as a Boolean, where "1" converts to True.
    ''' </summary>
    Public ShouldAddExistingPropToSelection As String
    Public ShouldRefreshOnlyBlankCell As String

    ''' <summary>
    ''' 同一名称から付与すべきコンポーネントのインデックスを取得する
    ''' </summary>
    ''' <param name="fileName">情報を付与すべきコンポーネントのファイル名</param>
    Private Function GetTargetIndex(ByVal fileName As String) As Integer
        ' Drops the leading "??" of each slot and compares field 2 with the argument, returning
        ' the first matching slot or -1.
        Dim outDataLength As Integer = UBound(G_OUTDATA)
        For index As Integer = 0 To outDataLength
            Dim splitOutData() As String = Split(Right(G_OUTDATA(index), _
                                                  Len(G_OUTDATA(index)) - 2), _
                                                  "??")
            ' ファイル名確認
            If splitOutData(2) = fileName Then
                Return index
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' 同一名称から付与すべきコンポーネントのインデックスを取得する
    ''' </summary>
    ''' <param name="fileName">情報を付与すべきコンポーネントのファイル名</param>
    Private Function GetTargetIndex(ByVal fileName As String, _
                                    ByVal configName As String) As Integer
        ' The same scan, except that field 2 must equal fileName and field 3 must equal
        ' configName; the first slot matching both is returned.
        Dim outDataLength As Integer = UBound(G_OUTDATA)
        For index As Integer = 0 To outDataLength
            Dim splitOutData() As String = Split(Right(G_OUTDATA(index), _
                                                  Len(G_OUTDATA(index)) - 2), _
                                                  "??")
            ' コンフィグレーション名確認
            If (splitOutData(2) = fileName And splitOutData(3) = configName) Then
                Return index
            End If
        Next
        Return -1
    End Function
    Private Function GetTargetIndexByProperty(ByVal propertyName As String) As Integer
        Return -1
    End Function
    ''' <summary>
    ''' SolidWorksの子コンポーネント情報を取得する
    ''' </summary>
    ''' <param name="Comp">取得対象部品の情報</param>
    ''' <param name="level">部品の名称データ表示用</param>
    Public Sub SetupCompChild(ByVal Comp As Component2, ByRef level As Integer)
        Dim lastChildIndex As Integer
        Dim vntComp2 As Object = Nothing
        Dim vntcomp As Object

        Dim pComp As Component2
        Dim intChk As Integer

        ' GetChildren returns only the direct children; deeper levels come from the recursive call
        ' below.
        vntcomp = Comp.GetChildren
        lastChildIndex = UBound(vntcomp)
        If lastChildIndex >= 0 Then
            ' subSetJun reorders the children to follow the reference features in SldDoc2's
            ' feature tree, which must be this component's document. Children with no matching
            ' feature are not copied into vntComp2 and so are not listed.
            Call subSetJun(vntcomp, vntComp2, lastChildIndex)
            lastChildIndex = UBound(vntComp2)
            ReDim vntcomp(lastChildIndex)
            For lngLoop As Integer = 0 To lastChildIndex
                vntcomp(lngLoop) = vntComp2(lngLoop)
            Next
            Dim Pos As Integer = InStrRev(Comp.GetPathName(), "\")
            Dim Path As String = Right(Comp.GetPathName(), (Len(Comp.GetPathName()) - Pos))
            For i As Integer = 0 To lastChildIndex
                pComp = vntcomp(i)
                intChk = pComp.GetSuppression

                ' Suppressed children are skipped along with their subtree. Lightweight children
                ' are fully resolved so their documents and children can be read, and at L0 they
                ' are set back to lightweight because intChk still holds the original state.
                Select Case intChk
                    Case swComponentSuppressionState_e.swComponentSuppressed
                        GoTo L0
                    Case swComponentSuppressionState_e.swComponentLightweight
                        pComp.SetSuppression2(swComponentSuppressionState_e.swComponentFullyResolved)
                End Select

                If G_INI_ENVELOPE = "1" Then
                    If pComp.IsEnvelope = True Then GoTo L0
                End If
                If G_INI_BUHINHYO = "1" Then
                    If pComp.ExcludeFromBOM = True Then GoTo L0
                End If
                If G_INI_HIDE = "1" Then
                    If pComp.Visible = False Then GoTo L0
                End If

                Dim pDoc As ModelDoc2 = Nothing
                pDoc = pComp.GetModelDoc2
                ' A child whose properties fncIsReferenceAtt flags is skipped. A child with no
                ' loaded document passes this check and is listed with empty property fields.
                If Not pDoc Is Nothing Then
                    If fncIsReferenceAtt(pDoc) = True Then
                        pDoc = Nothing
                        GoTo L0
                    Else
                        pDoc = Nothing
                    End If
                End If

                Dim cntr As Integer
                ' The new slot stays empty until fncGetVFData fills it. The slot, its level and
                ' the G_Comps entry are added together so they stay aligned.
                cntr = UBound(G_OUTDATA) + 1
                ReDim Preserve G_OUTDATA(cntr)
                ReDim Preserve G_LEVEL(cntr)
                G_LEVEL(cntr) = level

                ' 次のレベルを解釈するため, 部品情報を追加
                G_Comps.Add(pComp)
                ' SldDoc2 must point at the child before recursing, because the recursive call's
                ' subSetJun reads the child's feature tree.
                SldDoc2 = pComp.GetModelDoc
                ' Depth-first: a child's subtree is appended right after it, so every row is
                ' followed by its descendants before its next sibling.
                SetupCompChild(pComp, level + 1)

                cntr = cntr + 1
' Skip paths and the normal path meet here. SldDoc2 is cleared, which the parent can afford
' because its own subSetJun ran before this loop.
L0:
                If intChk = swComponentSuppressionState_e.swComponentLightweight Then
                    pComp.SetSuppression2(swComponentSuppressionState_e.swComponentLightweight)
                End If
                pComp = Nothing
                SldDoc2 = Nothing
            Next i

        End If

    End Sub


    ''' <summary>
    ''' Rebuilds vntcomp in the feature-tree order of SldDoc2. For a REFERENCE or SPLITREFERENCE
    ''' feature without a specific feature object, it takes the first child whose name after the
    ''' last "/" equals the feature name and clears that child in the copy, so it cannot match
    ''' twice. A feature that has a specific feature object contributes that object instead.
    ''' </summary>
    Private Sub subjun(ByRef vntcomp As Object, ByRef idx As Int16)

        Dim Feature As Feature
        Dim Data As String
        Dim sampidx, rcdidx, idx2 As Int16
        Dim vntComp2 As Object()


        vntComp2 = vntcomp
        ReDim vntcomp(idx)
        Feature = SldDoc2.FirstFeature
        rcdidx = 0
        Do While Not Feature Is Nothing
            Dim typeName As String = Feature.GetTypeName2
            If UCase(typeName) = "REFERENCE" _
            Or UCase(typeName) = "SPLITREFERENCE" Then
                If Feature.GetSpecificFeature2 Is Nothing _
                Then
                    Data = Feature.Name
                    For sampidx = 0 To idx
                        If Not vntComp2(sampidx) Is Nothing Then
                            Dim compName As String = vntComp2(sampidx).name
                            idx2 = InStrRev(compName, "/")
                            If Right(compName, (Len(compName) - idx2)) = Data Then
                                vntcomp(rcdidx) = vntComp2(sampidx)
                                rcdidx = rcdidx + 1
                                vntComp2(sampidx) = Nothing '取得アイテムは削除
                                Exit For
                            End If
                        End If
                    Next
                Else
                    vntcomp(rcdidx) = Feature.GetSpecificFeature2
                    rcdidx = rcdidx + 1
                End If
            End If
            Feature = Feature.GetNextFeature
        Loop

        ' rcdidx - 1 is the last filled index, and idx hands it back to the caller as the new
        ' upper bound.
        ReDim Preserve vntcomp(rcdidx - 1)
        idx = rcdidx - 1
        vntComp2 = Nothing

    End Sub
    ''' <summary>
    ''' 対象のソリッドワークス「部品」が参照ファイルか否かを判定する
    ''' </summary>
    ''' <param name="objPart">判定対象の部品
    ''' </param>
    ''' <returns>
    ''' 参照ファイル属性をもっている可能性がある場合, Trueが戻る.
    ''' </returns>
    ''' <remarks>
    ''' 結論的に言えばSldDoc.GetWorstBrokenFeatureConfigをつかったほうが
    ''' よいような気がする。
    ''' </remarks>
    Public Function fncIsReferenceAtt(ByRef objPart As ModelDoc2) As Boolean

        Dim bRetVal As Boolean = False
        Dim idx As Integer = 0
        Dim idxConf As Integer = 0
        Dim fieldName As String = ""
        Dim valOut As String = ""
        Dim confName As String = ""
        '--------------------------------------------------
        Dim swModelDocExt As ModelDocExtension
        Dim swCustPropMgr As CustomPropertyManager

        swModelDocExt = objPart.Extension

        '--------------------------------------------------
        ' File Property
        swCustPropMgr = swModelDocExt.CustomPropertyManager("")
        ' File-level properties are checked first, then those of every configuration. The first
        ' property that passes either test returns True at once; False comes back only when no
        ' property does.
        If swCustPropMgr.Count > 0 Then
            For idx = 0 To swCustPropMgr.Count - 1
                Dim valOut1 As String = ""
                Dim resolved As Boolean = False
                Dim wasResolved As Boolean = False

                fieldName = swCustPropMgr.GetNames(idx)
                ' UseCached is passed as True. The decision uses the raw value in valOut and the
                ' last Boolean out argument, which is held in wasResolved.
                swCustPropMgr.Get6(fieldName, True, _
                                   valOut, valOut1, _
                                   resolved, wasResolved)

                ' The text test needs a raw value longer than 10 characters that contains
                ' fromparent+.
                If wasResolved = True Then
                    ' 既に解決済と判断できる場合, 処理を終了
                    Return True

                ElseIf Len(valOut) > 10 Then
                    ' 属性から他を参照中と判断できる場合, 処理を終了
                    If InStr(valOut, "fromparent+") > 0 _
                    Then
                        Return True
                    End If
                End If
            Next
        End If
        swCustPropMgr = Nothing

        '--------------------------------------------------
        ' Configuration Property
        If objPart.GetConfigurationCount > 0 Then
            For idxConf = 0 To objPart.GetConfigurationCount - 1
                confName = objPart.GetConfigurationNames(idxConf)

                swCustPropMgr = swModelDocExt.CustomPropertyManager(confName)
                If swCustPropMgr.Count > 0 Then
                    For idx = 0 To swCustPropMgr.Count - 1
                        Dim valOut1 As String = ""
                        Dim resolved As Boolean = False
                        Dim wasResolved As Boolean = False

                        'Get ALl Property Names
                        fieldName = swCustPropMgr.GetNames(idx)
                        swCustPropMgr.Get6(fieldName, True, _
                                           valOut, valOut1, _
                                           resolved, wasResolved)

                        If wasResolved = True Then
                            '既に解決済と判断できる場合, 処理を終了
                            Return True

                        ElseIf Len(valOut) > 10 Then
                            '属性から他を参照中と判断できる場合, 処理を終了
                            If (InStr(valOut, "fromparent+") > 0) _
                            Then
                                Return True
                            End If
                        End If
                    Next
                End If
            Next
        End If

        Return bRetVal
    End Function
    ''' <summary>
    ''' Builds vntComp2 from vntComp in the order in which matching REFERENCE or SPLITREFERENCE
    ''' features appear in SldDoc2's feature tree. A child matches when its name after the last "/"
    ''' (or its whole name when there is none) equals the feature name; "Sub-1/Bolt-2" matches a
    ''' feature named "Bolt-2".
    ''' </summary>
    Private Sub subSetJun(ByRef vntComp As Object, ByRef vntComp2 As Object, ByRef idx As Integer)
        Dim Feature As Feature
        Dim Data As String
        Dim sampidx1, rcdidx As Int16
        Dim idx2 As Int16
        Dim Type As String


        Feature = SldDoc2.FirstFeature
        ' The first two characters of the revision string choose the call: 16 or more uses
        ' GetTypeName2, anything lower uses GetTypeName.
        If CShort(Left(Ckit.swApplication.RevisionNumber(), 2)) >= 16 Then
            Type = Feature.GetTypeName2
        Else
            Type = Feature.GetTypeName
        End If
        If UCase(Type) <> "REFERENCE" Then
' L0 is the loop head. Each GoTo L0 moves on to the next feature, and the sub ends when
' GetNextFeature returns Nothing.
L0:
            Feature = Feature.GetNextFeature()
            If Feature Is Nothing Then
                Exit Sub
            End If

            If CShort(Left(Ckit.swApplication.RevisionNumber(), 2)) >= 16 Then
                Type = Feature.GetTypeName2
            Else
                Type = Feature.GetTypeName
            End If
            If UCase(Type) = "REFERENCE" _
            Or UCase(Type) = "SPLITREFERENCE" Then

                For sampidx1 = 0 To idx
                    idx2 = InStrRev(vntComp(sampidx1).name, "/")
                    If idx2 = 0 Then
                        Data = vntComp(sampidx1).name
                    Else
                        Data = Right(vntComp(sampidx1).name, (Len(vntComp(sampidx1).name) - idx2))
                    End If
                    If Data = Feature.Name Then
                        ' The first match creates the array and later matches grow it by one with
                        ' Preserve, so vntComp2 gets one entry per matching feature.
                        If rcdidx = 0 Then
                            '初めてデータが格納されるとき
                            ReDim vntComp2(0)
                        Else
                            ReDim Preserve vntComp2(rcdidx)
                        End If
                        vntComp2(rcdidx) = vntComp(sampidx1)
                        rcdidx = rcdidx + 1
                        ' After a match, the remaining children are not checked against this
                        ' feature.
                        GoTo L0
                    End If
                Next
            Else
                GoTo L0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds slot intIdx with one "??"-prefixed field per column in column order. SYS columns come
    ''' from the path, level and configuration name; SW columns come from SldDoc2's custom
    ''' properties; NUM columns are 1; anything else is empty.
    ''' </summary>
    Private Sub fncGetVFData(ByVal intIdx As Integer, ByVal level As Integer, ByVal pDoc As ModelDoc2, ByVal strConfN As String)

        Dim strpName As String
        Dim intIdx2 As Integer
        Dim cnt1 As Int16
        Dim cnt2 As Int16

        Dim Buff As String = ""
        Dim Buff2 As String
        Dim strSpOutdata() As String
        Dim strSpOutdata2() As String

        Dim swConfig As Configuration = Nothing
        Dim swModelDocExt As ModelDocExtension = Nothing

        ' G_NUMIDX and G_UNIIDX are recomputed for every row, so they follow the last NUM column
        ' and the first Unique column of the current definitions.
        G_NUMIDX = 0
        G_OUTDATA(intIdx) = ""
        G_UNIIDX = ""
        For cnt1 = 0 To UBound(strAttcombination)

            If strUnique(cnt1) = "Unique" And G_UNIIDX = "" Then
                G_UNIIDX = cnt1
            End If

            Select Case strAttGetS(cnt1)

                Case "SYS"
                    Select Case strAttName(cnt1)
                        Case "レベル" : G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??" & level
                        Case ITEM_NAME_FILE
                            If pDoc Is Nothing Then
                                G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??"
                            Else
                                strpName = pDoc.GetPathName
                                intIdx2 = InStrRev(strpName, "\")
                                ' Keeps the part after the last backslash: "C:\a\b.SLDPRT" gives
                                ' intIdx2 5, and Right(..., 8) gives "b.SLDPRT".
                                strpName = Right(strpName, Len(strpName) - intIdx2)
                                G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??" & strpName
                            End If
                        Case "ファイル名のみ"
                            If pDoc Is Nothing Then
                                G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??"
                            Else
                                strpName = pDoc.GetPathName
                                intIdx2 = InStrRev(strpName, "\")
                                strpName = Right(strpName, Len(strpName) - intIdx2)
                                ' Removes the last 7 characters, the length of an extension such
                                ' as .SLDPRT or .SLDASM, so "b.SLDPRT" gives "b".
                                G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??" & Left(strpName, Len(strpName) - 7)
                            End If
                        Case ITEM_NAME_FOLDER
                            If pDoc Is Nothing Then
                                G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??"
                            Else
                                strpName = pDoc.GetPathName
                                intIdx2 = InStrRev(strpName, "\")
                                ' Keeps everything before the last backslash: "C:\a\b.SLDPRT"
                                ' gives "C:\a".
                                strpName = Left(strpName, intIdx2 - 1)
                                G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??" & strpName
                            End If
                        Case ITEM_NAME_CONFIG
                            If pDoc Is Nothing Then
                                G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??"
                            Else
                                ' The configuration name comes from the caller, not from pDoc.
                                G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??" & strConfN
                            End If
                        Case Else
                            G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??"
                    End Select
                Case "SW"
                    If strAttType(cnt1) = "C" Then
                        Buff2 = ""
                        ' SW values are read from SldDoc2, not pDoc, so the caller must point
                        ' SldDoc2 at the same document before each call. A document that is
                        ' not loaded gives an empty field.
                        If Not SldDoc2 Is Nothing Then swConfig = SldDoc2.GetConfigurationByName(strConfN)
                        If Not swConfig Is Nothing Then
                            ' Get2 fills Buff with the stored text and Buff2 with the evaluated
                            ' value. Evaluated columns take Buff2 and raw columns take Buff.
                            swConfig.CustomPropertyManager.Get2(strAttName(cnt1), Buff, Buff2)
                            swConfig = Nothing
                        End If
                        If isEvaluatedValueColumn(cnt1) Then
                            G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??" & Buff2
                        Else
                            G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??" & Buff
                        End If
                    ElseIf strAttType(cnt1) = "U" Then
                        Buff2 = ""
                        If Not SldDoc2 Is Nothing Then swModelDocExt = SldDoc2.Extension
                        If Not swModelDocExt Is Nothing Then
                            ' File properties use the manager for an empty configuration name, the
                            ' same choice SetupPropertyName makes for type U.
                            swModelDocExt.CustomPropertyManager("").Get2(strAttName(cnt1), Buff, Buff2)
                            swModelDocExt = Nothing
                        End If
                        If isEvaluatedValueColumn(cnt1) Then
                            G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??" & Buff2
                        Else
                            G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??" & Buff
                        End If
                    Else
                        ' A type other than C or U gives an empty field.
                        G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??"
                    End If

                Case "NUM"
                    ' Each NUM column writes 1, and G_NUMIDX ends at the last NUM column plus one.
                    ' A NUM definition yields two such columns, so the count that merging raises
                    ' is the second, evaluated one.
                    G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??1"
                    G_NUMIDX = cnt1 + 1
                Case Else
                    G_OUTDATA(intIdx) = G_OUTDATA(intIdx) & "??"
            End Select
        Next cnt1

        ' Quantity merging runs only when some column is NUM and there is more than the top slot.
        ' This row's Unique field and level are compared with the rows read before it. On the
        ' first match subSetNum adds one to that row's count and blanks this row. Rows already
        ' merged are "", so they are skipped.
        If G_NUMFLAG = True And UBound(G_OUTDATA) <> 0 Then  '数量処理
            '同一名称チェック
            strSpOutdata2 = Split(G_OUTDATA(intIdx), "??")

            For cnt2 = 0 To intIdx - 1
                If G_OUTDATA(cnt2) = "" Then
                Else

                    strSpOutdata = Split(G_OUTDATA(cnt2), "??")

                    ' Both splits keep the leading empty element, hence G_UNIIDX + 1. With the
                    ' file name as the Unique column, a second b.SLDPRT at the same level as an
                    ' earlier one raises the earlier count; the same file at another level stays a
                    ' separate row.
                    If strSpOutdata2(G_UNIIDX + 1) = strSpOutdata(G_UNIIDX + 1) AndAlso G_LEVEL(intIdx) = G_LEVEL(cnt2) Then
                        Call subSetNum(strSpOutdata, strSpOutdata2, intIdx, cnt2)
                        Exit For
                    End If
                End If
            Next cnt2
        End If
        strSpOutdata = Nothing
        strSpOutdata2 = Nothing

    End Sub

    ''' <summary>
    ''' Raises the count field of the earlier row intidx2 by one, so 1 becomes 2. That row is
    ''' rebuilt from field 1 onward with "??" before each field, which restores the
    ''' leading-separator format, and the current row intIdx is emptied. CShort limits the count to
    ''' the Short range.
    ''' </summary>
    Public Sub subSetNum(ByRef strSpOutdata() As String, ByRef strSpOutdata2() As String, ByRef intIdx As Integer, ByRef intidx2 As Int16)

        Dim cnt4 As Short

        strSpOutdata(G_NUMIDX) = CShort(strSpOutdata(G_NUMIDX)) + 1
        G_OUTDATA(intidx2) = ""
        For cnt4 = 1 To UBound(strSpOutdata)
            G_OUTDATA(intidx2) = G_OUTDATA(intidx2) & "??" & strSpOutdata(cnt4)
        Next cnt4
        G_OUTDATA(intIdx) = ""
    End Sub
    Public Function TryGetIniData() As Boolean
        Try
            ' A missing ini file is created empty beside the executable before any setting is
            ' read.
            strINIPath = My.Application.Info.DirectoryPath & "\" & G_ININAME_PROP
            If Not File.Exists(strINIPath) Then
                ' ファイルが存在しない場合新規作成
                File.WriteAllText(strINIPath, String.Empty)
            End If
            ' Six slots are allocated; the five reads below fill indexes 0 to 4 as whole numbers.
            ReDim G_INI_SYSTEM(5)
            G_INI_SYSTEM(0) = Int(fncSysIniRead(D_INI_SYSTEM, "レベル", strINIPath, "1", True))
            G_INI_SYSTEM(1) = Int(fncSysIniRead(D_INI_SYSTEM, ITEM_NAME_FILE, strINIPath, "1", True))
            G_INI_SYSTEM(2) = Int(fncSysIniRead(D_INI_SYSTEM, ITEM_NAME_FOLDER, strINIPath, "1", True))
            G_INI_SYSTEM(3) = Int(fncSysIniRead(D_INI_SYSTEM, ITEM_NAME_CONFIG, strINIPath, "1", True))
            G_INI_SYSTEM(4) = Int(fncSysIniRead(D_INI_SYSTEM, "評価値", strINIPath, "1", True))

            G_INI_SAMENAME = fncSysIniRead(D_INI_STATUS, "同一名称", strINIPath, "0", True)
            G_INI_ENVELOPE = fncSysIniRead(D_INI_JYOGAI, "エンベロープ", strINIPath, "0", True)
            G_INI_BUHINHYO = fncSysIniRead(D_INI_JYOGAI, "部品表除外", strINIPath, "0", True)
            G_INI_HIDE = fncSysIniRead(D_INI_JYOGAI, "非表示", strINIPath, "0", True)
            G_INI_COMBOERR = fncSysIniRead(D_INI_STATUS, D_INI_COMBOERR, strINIPath, "0", True)
            '合体属性に表示するファイルプロパティかそれともコンフィギュレーションに設定するか
            InitializeCOMPATT()
            G_DISPLAY_PROPERTY = New List(Of String)
            Dim Value As String
            Dim AttIdx As Integer
            Dim Key As String
            ' クラス取得属性値取得
            G_INI_GETATT = fncSysIniRead(D_INI_GETATTSW, D_INI_GETATT_KEY, strINIPath, "0", True)

            AttIdx = 0
            Value = ""
            ' Keys CompAtt1, CompAtt2 and so on are read in order. Reading stops at the first key
            ' that returns the "ERR" default or whose value makes CheckComma return anything but
            ' 6, so entries after that point are never read.
            Do While Value <> "ERR"
                Key = "CompAtt" & (AttIdx + 1).ToString
                Value = fncSysIniRead("CompAtt", Key, strINIPath, "ERR", False)
                If Value = "ERR" OrElse CheckComma(Value) <> 6 Then
                    Exit Do
                End If
                G_DISPLAY_PROPERTY.Add(Value)
                AttIdx = AttIdx + 1
            Loop
            ' 既存のプロパティ値を選択肢に加えるか
            ShouldAddExistingPropToSelection = fncSysIniRead(D_INI_DISPLAY, "既存のプロパティ値を選択肢に加える", strINIPath, "1", True)

            ' CSV読込みの設定を取得
            ' CSVをあらかじめ指定することもできるため, 名称で扱う.
            G_INI_CSVIN_TYPE = fncSysIniRead(D_INI_CSV_READING, D_INI_CSVIN_TYPE, strINIPath, "0", True)
            ' CSV読込みをプロパティで行う場合の項目
            G_INI_CSVIN_KEY = fncSysIniRead(D_INI_CSV_READING, D_INI_CSVIN_KEY, strINIPath, "", True)

            ' CSV読込時プロパティ値更新設定
            ShouldRefreshOnlyBlankCell = fncSysIniRead(D_INI_CSV_READING, D_INI_ONLY_BLANK_PROP, strINIPath, "1", True)

            Return True
        Catch ex As Exception
            ' Any exception, such as an ini file that cannot be created or a SystemData value Int
            ' cannot convert, makes the whole load return False. Settings read before the failure
            ' keep their new values.
            Return False
        End Try
    End Function
    Public Sub InitializeCOMPATT()
        ' The file-name entry is the only one marked Unique, so by default it is the
        ' quantity-merge key and the indented column in the grid. All three have type U and title
        ' flag 0, so they appear in G_TITLE.
        ReDim G_INI_COMPATT(2)
        '初期配列値
        G_INI_COMPATT(0) = "0,ファイル名,ファイル名,U,SYS,Unique,1"
        G_INI_COMPATT(1) = "0,フォルダ名,フォルダ名,U,SYS,,1"
        G_INI_COMPATT(2) = "0,コンフィギュレーション名,ｺﾝﾌｨｷﾞｭﾚｰｼｮﾝ名,U,SYS,,1"
    End Sub

    'Grid 表示データ処理
    ' 編集の場合であっても取得した値をGridに反映するためのメソッド
    Public Sub subSetForm(ByRef NEWfrmvf As MainForm, ByVal evaluateRowShouldBeBlank As Boolean)

        Dim cntr As Integer
        Dim cnt2 As Integer

        Dim strSpTitleData() As String
        Dim strSpOutdata() As String
        ' Grid column 0 holds this check box, column 1 the row number and column 2 the level, so
        ' data column n sits at grid column n + 3.
        Dim dgBoxCol As New DataGridViewCheckBoxColumn

        '以下、コンボボックスの件追加　2015.12.15
        Dim dgAryComboCol() As Object
        Dim dgComboCol As DataGridViewComboBoxColumn

        ' This covers the whole method: a statement that raises an error is passed over and the
        ' next one runs.
        On Error Resume Next
        If G_OUTDATA.Length < 1 Then
            NEWfrmvf.DataGridViewMain.Rows.Clear()
            Exit Sub
        End If

        ' G_TITLE has no leading separator, so strSpTitleData(n) is the title of data column n.
        strSpTitleData = Split(G_TITLE, "??")

        '初期設定消す
        Dim cnt1 As Integer
        Dim cnt3 As Integer
        Dim comboflag As Boolean

        '以下、コンボボックスの件追加　2015.12.15
        cnt1 = 0
        ' Counts combo candidates first: property columns from index 3 on that are not evaluated
        ' columns and whose field 5 is not blank. In these columns field 5 names a list file.
        For cntr = 0 To UBound(strSpTitleData)
            If Trim(strUnique(cntr)) <> "" And cntr >= FIXED_COLUMN_COUNT Then
                If Not isEvaluatedValueColumn(cntr) Then
                    cnt1 = cnt1 + 1
                End If
            End If
        Next

        ReDim dgAryComboCol(cnt1)

        ' Combo objects are made for every candidate, but each is inserted into the grid only if
        ' its list file yields at least one line.
        For cntr = 0 To cnt1 - 1
            dgAryComboCol(cntr) = New DataGridViewComboBoxColumn
        Next

        With dgBoxCol
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .CellTemplate = New DataGridViewCheckBoxCell
            .ReadOnly = False
        End With

        With NEWfrmvf.DataGridViewMain
            .RowCount = 0
            .ColumnCount = 0
            .Refresh()
            .ReadOnly = False
            .EditMode = DataGridViewEditMode.EditOnEnter    'セルの編集方法変更
            Call .Columns.Insert(0, dgBoxCol)
            Call .Columns.Add("No.", "No.")                         'No. 0
            .Columns(1).SortMode = DataGridViewColumnSortMode.Programmatic
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .Columns(1).Resizable = DataGridViewTriState.True
            .Columns(1).ReadOnly = True

            Call .Columns.Add("レベル", "レベル")                         'Name   2
            .Columns(2).SortMode = DataGridViewColumnSortMode.Programmatic
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .Columns(2).Resizable = DataGridViewTriState.True
            .Columns(2).ReadOnly = True

            ' From here cnt1 counts the combo columns actually used, so a candidate without a list
            ' file leaves its object for the next candidate.
            cnt1 = 0    '2017.01.10
            If G_INI_SYSTEM(0) = 0 Then .Columns(2).Visible = False

            Dim strFileComboName As String

            '以下、コンボボックス機能追加　2015.12.15
            For cntr = 0 To UBound(strSpTitleData)

                If Trim(strUnique(cntr)) <> "" And cntr >= FIXED_COLUMN_COUNT And Not isEvaluatedValueColumn(cntr) Then
                    '一覧表から 追加

                    strFileComboName = strUnique(cntr)
                    ' Relative list paths resolve against the application folder: ".\list.txt" and
                    ' ".list.txt" both become the folder plus "\list.txt".
                    If Left(strFileComboName, 2) = ".\" Then
                        strFileComboName = My.Application.Info.DirectoryPath & Right(strFileComboName, Len(strFileComboName) - 1)
                    ElseIf Left(strFileComboName, 1) = "." Then
                        strFileComboName = My.Application.Info.DirectoryPath & "\" & Right(strFileComboName, Len(strFileComboName) - 1)
                    End If

                    ' Dir returns a non-empty name only when the file exists; otherwise the column
                    ' is added as plain text.
                    If Dir(strFileComboName) <> "" Then     ''戻り値

                        dgAryComboCol(cnt1).HeaderText = strSpTitleData(cntr)
                        dgAryComboCol(cnt1).Name = strSpTitleData(cntr)
                        dgAryComboCol(cnt1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                        dgAryComboCol(cnt1).ReadOnly = False
                        dgAryComboCol(cnt1).AutoComplete = False
                        dgAryComboCol(cnt1).Resizable = DataGridViewTriState.True
                        Dim listLine As String
                        ' Lines are read as UTF-8, and a repeated line is added only once.
                        ' comboflag records that at least one line was read, so an empty file
                        ' gives a plain text column.
                        Dim swReader As New StreamReader(strFileComboName, New UTF8Encoding(False))
                        comboflag = False
                        Using swReader
                            Do While Not swReader.EndOfStream
                                listLine = swReader.ReadLine()
                                dgComboCol = DirectCast(dgAryComboCol(cnt1), DataGridViewComboBoxColumn)
                                If Not dgComboCol.Items.Contains(listLine) Then
                                    dgComboCol.Items.Add(listLine)
                                End If
                                comboflag = True
                            Loop
                        End Using

                        ' 選択項目に既存の値を加える設定がされている場合,
                        '   既存のプロパティ値を選択項目に加える
                        If ShouldAddExistingPropToSelection Then
                            For cnt2 = 0 To UBound(G_OUTDATA)
                                If G_OUTDATA(cnt2) <> "" Then
                                    strSpOutdata = Split(Right(G_OUTDATA(cnt2), Len(G_OUTDATA(cnt2)) - 2), "??")
                                    Dim itemExists As Boolean = False
                                    For cnt3 = 0 To dgAryComboCol(cnt1).Items.Count - 1
                                        If dgAryComboCol(cnt1).Items(cnt3) = strSpOutdata(cntr) Then
                                            ' 追加対象がコンボボックスに存在する場合, 追加しない
                                            itemExists = True
                                            Exit For
                                        End If
                                    Next
                                    If Not itemExists Then
                                        ' 追加対象が存在しない場合, 値を追加
                                        dgAryComboCol(cnt1).Items.Add(strSpOutdata(cntr))
                                    End If
                                End If
                            Next
                        End If

                        If comboflag = True Then
                            ' The combo lands at grid position cntr + 3, which equals the current
                            ' column count because columns are added strictly in order.
                            NEWfrmvf.DataGridViewMain.Columns.Insert(cntr + 3, dgAryComboCol(cnt1))
                            cnt1 = cnt1 + 1
                        Else
                            Dim columnName = strSpTitleData(cntr) & If(isEvaluatedValueColumn(cntr), EVALUATED_VALUE_COLUMN_NAME, "")
                            Dim headerText = If(isEvaluatedValueColumn(cntr), EVALUATED_VALUE_COLUMN_NAME, strSpTitleData(cntr))
                            .Columns.Add(columnName, headerText)
                            .Columns(cntr + 3).SortMode = DataGridViewColumnSortMode.Programmatic
                            .Columns(cntr + 3).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                            .Columns(cntr + 3).Resizable = DataGridViewTriState.True
                        End If
                    Else
                        Dim columnName = strSpTitleData(cntr) & If(isEvaluatedValueColumn(cntr), EVALUATED_VALUE_COLUMN_NAME, "")
                        Dim headerText = If(isEvaluatedValueColumn(cntr), EVALUATED_VALUE_COLUMN_NAME, strSpTitleData(cntr))
                        .Columns.Add(columnName, headerText)
                        .Columns(cntr + 3).SortMode = DataGridViewColumnSortMode.Programmatic
                        .Columns(cntr + 3).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                        .Columns(cntr + 3).Resizable = DataGridViewTriState.True
                    End If
                Else
                    ' An evaluated column is named after its title plus ⇒(評価値), which keeps it
                    ' distinct from the raw column, and shows only ⇒(評価値) as its header.
                    Dim columnName = strSpTitleData(cntr) & If(isEvaluatedValueColumn(cntr), EVALUATED_VALUE_COLUMN_NAME, "")
                    Dim headerText = If(isEvaluatedValueColumn(cntr), EVALUATED_VALUE_COLUMN_NAME, strSpTitleData(cntr))
                    .Columns.Add(columnName, headerText)
                    .Columns(cntr + 3).SortMode = DataGridViewColumnSortMode.Programmatic
                    .Columns(cntr + 3).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    .Columns(cntr + 3).Resizable = DataGridViewTriState.True
                End If

                ' Fixed columns are always read-only and are hidden when their SystemData index
                ' cntr + 1 is 0: 1 for the file name, 2 for the folder, 3 for the configuration.
                If cntr < FIXED_COLUMN_COUNT Then '<<初期状態>>
                    If G_INI_SYSTEM(cntr + 1) = 0 Then .Columns(cntr + 3).Visible = False
                    .Columns(cntr + 3).ReadOnly = True
                Else
                    ' Evaluated columns are read-only and shown only when SystemData index 4 is
                    ' not 0; raw property columns stay editable and visible.
                    .Columns(cntr + 3).Visible = Not (isEvaluatedValueColumn(cntr) And G_INI_SYSTEM(4) = 0)
                    .Columns(cntr + 3).ReadOnly = isEvaluatedValueColumn(cntr)
                End If

                If isEvaluatedValueColumn(cntr) Then
                    .Columns(cntr + 3).DefaultCellStyle.BackColor = System.Drawing.SystemColors.ControlLight
                End If
            Next cntr

            cnt3 = 0
            ' One grid row is created per G_OUTDATA slot, but only non-empty slots are filled
            ' through cnt3, so slots emptied by merging leave blank rows after the filled ones.
            If UBound(G_OUTDATA) > 0 Then
                For cntr = 0 To UBound(G_OUTDATA) - 1
                    .Rows.Add()
                Next cntr
            End If
            .Rows.Add()
            For cntr = 0 To UBound(G_OUTDATA)
                If G_OUTDATA(cntr) <> "" Then
                    ' Dropping the first two characters removes the leading "??", so field n lands
                    ' in grid column n + 3. The loop stops one short so that the empty trailing
                    ' field is not written.
                    strSpOutdata = Split(Right(G_OUTDATA(cntr), Len(G_OUTDATA(cntr)) - 2), "??")
                    .Rows(cnt3).Cells(2).Value = G_LEVEL(cntr)
                    For cintidx As Integer = 0 To UBound(strSpOutdata) - 1
                        ' The Unique column is indented by one space per level, so a level-2 child
                        ' shows "  b.SLDPRT".
                        If cintidx = G_UNIIDX Then
                            If cnt3 = 0 Then G_UNIQUE = strSpOutdata(cintidx)
                            .Rows(cnt3).Cells(cintidx + 3).Value = Space(G_LEVEL(cntr)) & strSpOutdata(cintidx)
                        Else
                            If TypeOf (.Rows(cnt3).Cells(cintidx + 3)) Is DataGridViewComboBoxCell Then
                                Dim comboCell As DataGridViewComboBoxCell = .Rows(cnt3).Cells(cintidx + 3)
                                ' A value missing from the combo's list is cleared rather than
                                ' shown.
                                If comboCell.Items.Contains(strSpOutdata(cintidx)) Then
                                    comboCell.Value = strSpOutdata(cintidx)
                                Else
                                    comboCell.Value = Nothing
                                End If
                            Else
                                ' When the caller asks for it, evaluated cells are left empty.
                                If evaluateRowShouldBeBlank AndAlso ColumnNameIsForEvaluatedValue(.Columns(cintidx + 3).Name) Then
                                    Continue For
                                End If
                                .Rows(cnt3).Cells(cintidx + 3).Value = Trim(strSpOutdata(cintidx))
                            End If
                            ' Cells from data column 5 on that are not evaluated are explicitly
                            ' unlocked.
                            If (cintidx > 4 AndAlso Not ColumnNameIsForEvaluatedValue(.Columns(cintidx + 3).Name)) Then
                                .Rows(cnt3).Cells(cintidx + 3).ReadOnly = False
                            End If
                        End If
                    Next
                    cnt3 = cnt3 + 1
                End If
            Next cntr
            ' Grey marks the number column, the level column and the three fixed data columns,
            ' grid columns 1 to 5.
            .Columns(1).DefaultCellStyle.BackColor = System.Drawing.SystemColors.ControlLight
            .Columns(2).DefaultCellStyle.BackColor = System.Drawing.SystemColors.ControlLight
            .Columns(3).DefaultCellStyle.BackColor = System.Drawing.SystemColors.ControlLight
            .Columns(4).DefaultCellStyle.BackColor = System.Drawing.SystemColors.ControlLight
            .Columns(5).DefaultCellStyle.BackColor = System.Drawing.SystemColors.ControlLight
            .Rows(0).Cells(0).Selected = True

            ' 表示しておくべきヘッダリストを取得する
            Dim visibleNameAndTypePairs As New Dictionary(Of String, Boolean)
            For Each attribInfo In G_INI_COMPATT
                Dim splitCompInfo As String() = Split(attribInfo, ",")
                visibleNameAndTypePairs.Add(splitCompInfo(1) & If(splitCompInfo(3) <> "C", "(U)", "(C)"), splitCompInfo(6) = "0")
            Next
            For Each column As DataGridViewColumn In .Columns
                column.ReadOnly = visibleNameAndTypePairs(column.HeaderText)
                If visibleNameAndTypePairs(column.HeaderText) Then
                    column.DefaultCellStyle.BackColor = System.Drawing.SystemColors.ControlLight
                End If
            Next
            ' This runs before numbering, so rows hidden as repeats get no number.
            SetSameNameVisibility(G_INI_SAMENAME = "0", NEWfrmvf.DataGridViewMain)
            ' Widths are applied by position, so this runs after every column exists.
            GridWidth_Read(NEWfrmvf)

            ' No.再採番
            Dim rowIndex As Integer = 1
            For Each row As DataGridViewRow In .Rows
                If Not row.Visible Then
                    Continue For
                End If
                row.Cells(1).Value = rowIndex
                rowIndex = rowIndex + 1
            Next
            .AllowUserToAddRows = False


        End With
        strSpTitleData = Nothing
        strSpOutdata = Nothing

    End Sub

    ''' <summary>
    ''' With visible False, each row from 1 on hides every later row whose trimmed cells in grid
    ''' columns 3 and 5 (file name and configuration under the default definitions) match its own,
    ''' and it clears that row's check box. Trim removes the level indentation, so the same file and
    ''' configuration at different depths count as repeats. Rows 0 and 1 are never hidden.
    ''' </summary>
    Private Sub SetSameNameVisibility(ByVal visible As Boolean, ByVal dataGridView As DataGridView)
        If visible = False Then
            With dataGridView
                Dim fileName As String
                Dim configName As String
                Dim i As Integer
                Dim j As Integer
                For i = 1 To .RowCount - 2
                    If .Rows(i).Height > 0 Then
                        fileName = .Rows(i).Cells(3).Value
                        fileName = Trim(fileName)
                        configName = .Rows(i).Cells(5).Value
                        configName = Trim(configName)
                        For j = i + 1 To .RowCount - 1
                            If fileName = Trim(.Rows(j).Cells(3).Value) And configName = Trim(.Rows(j).Cells(5).Value) Then
                                .Rows(j).Cells(0).Value = 0
                                .Rows(j).Visible = False
                            End If
                        Next j
                    End If
                Next i
            End With
        Else
            ' Showing all rows starts at row 1; row 0 is left as it is.
            With dataGridView
                Dim i As Integer
                For i = 1 To .RowCount - 1
                    .Rows(i).Visible = True
                Next i
            End With
        End If
    End Sub

    ''' <summary>
    ''' Widths come from GridWidth.txt in the application folder, one line per column in grid order.
    ''' Val reads each line's leading number, and lines beyond the column count are ignored.
    ''' </summary>
    Private Sub GridWidth_Read(ByRef NEWfrmvf As MainForm)

        On Error Resume Next
        Dim Ln As String
        Dim fileNumberRef As Long
        Dim PathName As String
        fileNumberRef = FreeFile()
        Dim intIdx As Integer

        PathName = My.Application.Info.DirectoryPath & "\GridWidth.txt"
        If File.Exists(PathName) Then
            FileOpen(fileNumberRef, PathName, OpenMode.Input)
            intIdx = 0
            With NEWfrmvf.DataGridViewMain
                Do Until EOF(fileNumberRef)
                    Ln = LineInput(fileNumberRef)
                    .Columns(intIdx).Width = Val(Ln)
                    intIdx = intIdx + 1
                    If intIdx >= .ColumnCount Then Exit Do
                Loop
            End With
            FileClose(fileNumberRef)
        Else
            ' Without the file every column is 100 wide, except the check box, number and level
            ' columns, which get 32, 40 and 64.
            With NEWfrmvf.DataGridViewMain
                For Each c As DataGridViewColumn In .Columns
                    c.Width = 100
                Next c
                .Columns(0).Width = 32
                .Columns(1).Width = 40
                .Columns(2).Width = 64
            End With
        End If
    End Sub

    ''' <summary>
    ''' Returns UBound(Data), or -1 when UBound raises an error, for example when Data is Nothing or
    ''' not an array; a three-element array gives 2.
    ''' </summary>
    Public Function fncIdxChk(ByVal Data) As Int16
        On Error Resume Next
        fncIdxChk = -1
        fncIdxChk = UBound(Data)
    End Function

End Module
