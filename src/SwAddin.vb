' Registers this COM-visible add-in with SolidWorks, then, on load, checks the host's major
' revision and a license before adding menu items. RegisterFunction and UnregisterFunction run at
' COM registration time, while ConnectToSW and DisconnectFromSW run when SolidWorks loads and
' unloads the add-in. Menu entries name public methods of this class as callbacks, so those method
' names and the strings passed to the menu calls must stay in step. When the version is rejected,
' a timestamp is saved in the current user's registry so that a retry within 30 seconds fails
' without another message.
Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorksTools
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO

<Guid("C03DEFF1-226F-40E9-BFC7-2060FD85CAA1"), ComVisible(True)>
<SwAddinAttribute(Description:="BrinoNix description", Title:="BrinoNix", LoadAtStartup:=True)>
Partial Public Class SwAddin
    Implements SolidWorks.Interop.swpublished.SwAddin

    ''' <summary>
    ''' Set in ConnectToSW. It is used later to remove menus, so DisconnectFromSW depends on
    ''' ConnectToSW having run first.
    ''' </summary>
    WithEvents iSwApp As SldWorks

    Public ReadOnly Property SwApp() As SldWorks
        Get
            Return iSwApp
        End Get
    End Property
    ''' <summary>
    ''' Cookie handed over by SolidWorks in ConnectToSW. Every menu call and the callback
    ''' registration pass it to tie entries to this add-in.
    ''' </summary>
    Dim addinID As Integer

    Public Const TOOLNAME As String = "プロパティ編集登録ツール"

#Region "SolidWorks Registration"
    ''' <summary>
    ''' Runs during COM registration of the assembly. It copies the SwAddinAttribute values into the
    ''' registry keys that SolidWorks reads to list and auto-load add-ins.
    ''' </summary>
    <ComRegisterFunctionAttribute()>
    Public Shared Sub RegisterFunction(ByVal t As Type)
#Region "Get Custom Attribute: SwAddinAttribute"
        Dim SWattr As SwAddinAttribute = Nothing
        ' Read from this class rather than from t. If the attribute is missing, SWattr stays
        ' Nothing and the Description access below raises the NullReferenceException handled
        ' further down.
        Dim attributes() As System.Attribute =
            System.Attribute.GetCustomAttributes(GetType(SwAddin), GetType(SwAddinAttribute))

        If (attributes.Length > 0) Then
            SWattr = CType(attributes(0), SwAddinAttribute)
        End If
#End Region

        Try
            Dim rk As RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Dim skey As RegistryKey = rk.CreateSubKey(
                "SOFTWARE\SolidWorks\Addins\{" + t.GUID.ToString() + "}")
            ' Sets the key's default value to 0 next to the description and title.
            skey.SetValue(Nothing, 0)

            skey.SetValue("Description", SWattr.Description)
            skey.SetValue("Title", SWattr.Title)

            Dim rkAddin As RegistryKey = Microsoft.Win32.Registry.CurrentUser

            rkAddin = rkAddin.CreateSubKey(
                "Software\SolidWorks\AddInsStartup\{" + t.GUID.ToString() + "}")
            ' Stores LoadAtStartup as a DWord under the current user's startup key.
            rkAddin.SetValue(Nothing, SWattr.LoadAtStartup, RegistryValueKind.DWord)
        Catch e As NullReferenceException
            Console.WriteLine("There was a problem registering this dll: SWattr is null.\n " & e.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem registering this dll: SWattr is null.\n" & e.Message)

        Catch e As Exception
            Console.WriteLine("There was a problem registering this dll: " & e.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem registering this dll: " & e.Message)
        End Try
    End Sub

    <ComUnregisterFunction()>
    Public Shared Sub UnregisterFunction(ByVal t As Type)
        Try
            Dim rk As RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Dim rkAddin As RegistryKey = Microsoft.Win32.Registry.CurrentUser
            ' Both keys are deleted under the same GUID used at registration. If either key is
            ' absent, the exception is caught and reported rather than thrown.
            rk.DeleteSubKey("SOFTWARE\SolidWorks\Addins\{" + t.GUID.ToString() + "}")
            rkAddin.DeleteSubKey("Software\SolidWorks\AddInsStartup\{" + t.GUID.ToString() + "}")
        Catch e As NullReferenceException
            Console.WriteLine("There was a problem unregistering this dll: SWattr is null.\n " & e.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: SWattr is null.\n" & e.Message)

        Catch e As Exception
            Console.WriteLine("There was a problem unregistering this dll: " & e.Message)
            System.Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: " & e.Message)
        End Try
    End Sub

#End Region

#Region "SolidWorks Add-in Callbacks"

    Public Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.ConnectToSW
        iSwApp = CType(ThisSW, SldWorks)
        addinID = Cookie
        ' Shares the application object with code outside this class through Ckit.swApplication,
        ' which EditProperty later reads.
        Ckit.swApplication = CType(ThisSW, SldWorks)
        Dim dtLicChedate As Date = MTimeCheck.DefautDate

        'コールバックバージョン
        iSwApp.SetAddinCallbackInfo(0, Me, addinID)

        'SolidWorksバージョン取得
        Const SW_V2023 As Short = 31
        Const SW_V2025 As Short = 33
        Const SW_V2026 As Short = 34
        ' Reads the major revision from the first two characters. For example, "33.1.0" gives 33,
        ' which passes the check below, while "34.0.0" gives 34, which fails.
        Dim swBuild As Double = Val(Left(iSwApp.RevisionNumber(), 2))
        ' Only majors 31 through 33 load. Any other value ends in Return False, so the add-in
        ' never connects.
        If swBuild < SW_V2023 Or swBuild > SW_V2025 Then
            Dim sKeyName As String = "Software\CKIT\BTKIT0010100SWCK2010"
            Dim rkAddin As RegistryKey = Registry.CurrentUser.OpenSubKey(sKeyName, True)
            Dim strMsg As String
            If Not rkAddin Is Nothing Then
                ' If value "99" is missing, the current time is used instead, so the difference
                ' below is about zero and the message is still shown.
                dtLicChedate = CDate(CStr(rkAddin.GetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))))
                ' For example, a value saved 10 seconds ago gives 10, which falls inside the
                ' 0.5–30 second window, so the add-in quits silently instead of showing the
                ' warning twice.
                Dim tsDiff As TimeSpan = CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - dtLicChedate
                '前回のメッセージ表示から30秒以内のとき(アドイン立ち上げ時)
                If tsDiff.TotalSeconds >= 0.5 And tsDiff.TotalSeconds <= 30 Then
                    rkAddin.Close()
                    Return False
                End If
            End If
            ' Major 34 gets its own sentence, and every other rejected major gets the generic one.
            strMsg = "現在、使用中のツールはSolidWorks2025対応版です。" + vbCr + vbCr
            If swBuild = SW_V2026 Then
                strMsg = strMsg + "SolidWorks2026は、未対応バージョンのため、組込を中止します。"
            Else
                strMsg = strMsg + "未対応バージョンのため、組込を中止します。"
            End If

            MsgBox(strMsg, vbExclamation, "ＣＡＤ便利ツール")
            ' Records when the message was shown, creating the key first if it does not exist, so
            ' the 30-second window can be checked on the next attempt.
            If Not rkAddin Is Nothing Then
                rkAddin.SetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
            Else
                Dim rkAdd = Registry.CurrentUser
                rkAddin = rkAdd.CreateSubKey(sKeyName)
                rkAddin.SetValue("99", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
            End If
            rkAddin.Close()
            Return False
        End If

        ' Runs only after the version check passes. A failed license check stops loading before
        ' any menu is added.
        Dim doLic As Boolean = MTimeCheck.LicCheck(True)
        If doLic = False Then
            Return False
        End If

        'ツールバーボタン
        iSwApp.AddMenuItem4(swDocumentTypes_e.swDocPART, addinID, "プロパティ編集登録ツール@コレクションキットR", 0, "EditProperty", "", TOOLNAME, "")
        ' Both part and assembly documents get the same entry, and its callback is EditProperty.
        iSwApp.AddMenuItem4(swDocumentTypes_e.swDocASSEMBLY, addinID, "プロパティ編集登録ツール@コレクションキットR", 0, "EditProperty", "", TOOLNAME, "")
        g_AddinMenuSW = 1

        Dim nSubCount As Integer
        Dim strSubMenu As Object
        Dim nSubIndex As Integer
        ' The shared license submenu may already exist. Finding "ライセンス返却" clears g_AddinMenuSW so
        ' the submenu and its two items are not added a second time.
        nSubCount = iSwApp.Frame().GetSubMenuCount(swDocumentTypes_e.swDocNONE, "コレクションキットR")
        If nSubCount > 0 Then
            strSubMenu = iSwApp.Frame().GetSubMenus(swDocumentTypes_e.swDocNONE, "コレクションキットR")
            For nSubIndex = 0 To nSubCount - 1
                If strSubMenu(nSubIndex) = "ライセンス返却" Then
                    g_AddinMenuSW = 0
                    Exit For
                End If
            Next
        End If

        If g_AddinMenuSW = 1 Then
            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "@コレクションキットR", -1, "", "", "コレクションキットR", "")
            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "ライセンス返却@コレクションキットR", -1, "PririmexLHenkyaku", "", "コレクションキット", "")
            iSwApp.AddMenuItem3(swDocumentTypes_e.swDocNONE, addinID, "残日数表示@コレクションキットR", -1, "PririmexLkcheck", "", "コレクションキット", "")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Removes only the part and assembly entries. The shared license submenu added in ConnectToSW
    ''' stays in place.
    ''' </summary>
    Public Function DisconnectFromSW() As Boolean Implements SolidWorks.Interop.swpublished.SwAddin.DisconnectFromSW
        iSwApp.RemoveMenu(swDocumentTypes_e.swDocPART, "プロパティ編集登録ツール@コレクションキットR", "")
        iSwApp.RemoveMenu(swDocumentTypes_e.swDocASSEMBLY, "プロパティ編集登録ツール@コレクションキットR", "")
        Return True
    End Function

#End Region

#Region "UserControl Callbacks"

    Public Sub EditProperty()

        ' Any runtime error from here on is skipped, and execution continues with the next
        ' statement.
        On Error Resume Next
        Dim doLic As Boolean = MTimeCheck.LicCheck(False)
        If doLic = False Then
            MsgBox("ライセンスの取得ができないため実行できません。", vbExclamation, "ＣＡＤ便利ツール")
        Else

            ' An empty result means there is no usable active document, so nothing opens.
            g_strCmnd = fncGetActive()

            If g_strCmnd = "" Then
                Exit Sub
            Else
                ' Stores the active document in TopModel before MainForm opens, so the form can
                ' work on it.
                TopModel = Ckit.swApplication.ActiveDoc
                ' MainForm opens modally only when TryGetIniData returns True on both calls.
                If TryGetIniData() Then
                    If TryGetIniData() Then
                        Dim objMain As New MainForm()
                        objMain.ShowDialog()
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub PririmexLkcheck()


        ' Callback for the remaining-days menu item, passed straight to Lkcheck.
        Call Lkcheck()

    End Sub

    Public Sub PririmexLHenkyaku()

        ' Callback for the license-return menu item, passed straight to Henkyaku.
        Call Henkyaku()

    End Sub

#End Region

End Class
