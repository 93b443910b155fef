''' <summary>
''' Wraps Win32 calls for window placement, shell launching and INI profile access, and adds small
''' text helpers. fncSysIniRead reads a value and, when the key is absent, calls fncWriteValueString
''' to store the supplied default. GetIniString is a plainer read that returns an empty string for a
''' missing key. The remaining helpers count commas, test a column-name suffix and parse integers
''' with a fallback.
''' </summary>
Module mdlCommon
    Public g_strCmnd As String
    Public g_AddinMenuSW As Integer

    Public Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
    Public Declare Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    Public Const SW_SHOWNORMAL As Short = 1
    ''' <summary>
    ''' These constants name the INI section and the keys that hold a save folder's drive and path.
    ''' </summary>
    Public Const INI_SaveFol_Section As String = "SetSave"
    Public Const INI_SaveFol_Drive As String = "SaveDrive"
    Public Const INI_SaveFol_Path As String = "SavePath"

    ' INIファイルから読み込む関数
    Function fncSysIniRead(ByVal strWkKbn As String, ByVal strWkKey As String, ByVal strIniFileName As String, ByVal defaultValue As String, Optional ByVal shouldGenerateKeyIfBlank As Boolean = True) As String

        ' The API writes into this null-filled buffer and ends the value with a null. The value is
        ' read back as the text before the first null, so values longer than the buffer are cut
        ' short.
        Dim strIniRead As New String(vbNullChar, 512)
        Dim intIniLength As Short = 512
        Dim result As String

        ' "ERR" is returned when the key or file is missing. A stored value that is literally
        ' "ERR" is treated the same way.
        Dim intResult As Short = GetPrivateProfileString(strWkKbn, strWkKey, "ERR", strIniRead, intIniLength, strIniFileName & vbNullChar)

        ' For a buffer holding "abc" followed by nulls, InStr gives 4 and Left keeps 3 characters,
        ' giving "abc". Surrounding spaces are then trimmed.
        result = Trim(Left(strIniRead, InStr(strIniRead, vbNullChar) - 1))

        ' Writing the default makes later reads find the key. With the flag off, callers receive
        ' "ERR" itself.
        If result = "ERR" AndAlso shouldGenerateKeyIfBlank Then
            fncWriteValueString(strWkKbn, strWkKey, defaultValue, strIniFileName)
            Return defaultValue
        Else
            Return result
        End If

    End Function

    Public Function GetIniString(ByVal garSection As String, ByVal garKey As String, ByVal garFileName As String) As String

        Dim mstrString As String
        Dim mintLen As Integer
        Dim mszStr As String = New String(vbNullChar, 512)

        mstrString = ""
        ' The empty default makes a missing key yield "". Unlike fncSysIniRead, nothing is trimmed
        ' or written back.
        mintLen = GetPrivateProfileString(garSection, garKey, mstrString, mszStr, 512, garFileName)
        GetIniString = Microsoft.VisualBasic.Left(mszStr, InStr(mszStr, vbNullChar) - 1)
    End Function

    Public Sub fncWriteValueString(ByVal garSection As String, ByVal garKey As String, ByVal garValue As String, ByVal garFileName As String)
        WritePrivateProfileString(garSection, garKey, garValue, garFileName)
    End Sub

    ' 2分割分類コード数カウント
    Public Function CheckComma(ByRef strAtt As String) As Short
        Dim commaCount As Short = 0
        Dim commaPosition As Short = InStr(strAtt, ",")
        Do Until commaPosition = 0
            commaCount = commaCount + 1
            ' The search resumes just past the last comma found. For "a,b,c" the hits are at 2 and
            ' 4, so the count is 2.
            commaPosition = InStr(commaPosition + 1, strAtt, ",")
        Loop
        Return commaCount
    End Function

    Function ColumnNameIsForEvaluatedValue(ByVal columnName As String) As Boolean
        ' The name must end with the constant and differ from it, so it must be strictly longer.
        ' And evaluates both sides.
        Return Right(columnName, EVALUATED_VALUE_COLUMN_NAME.Length) = EVALUATED_VALUE_COLUMN_NAME And columnName <> EVALUATED_VALUE_COLUMN_NAME
    End Function

    Private Function GetSpecificPropertyValuesAsList() As List(Of String)
        Return Nothing
    End Function

    Public Function ToInteger(ByVal text As String, Optional ByVal defaultValue As Integer = 1) As Integer
        Dim tmpCount As Integer
        ' Surrounding whitespace is ignored. Empty or non-numeric text returns the default, which
        ' is 1 unless given.
        If Integer.TryParse(text.Trim(), tmpCount) Then
            Return tmpCount
        End If
        Return defaultValue
    End Function

End Module
