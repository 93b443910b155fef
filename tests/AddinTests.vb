Imports Microsoft.Win32
Imports SolidWorks.Interop.swconst

Public Class AddinTests
    Inherits AddinTest

    ''' <summary>
    ''' Registry key under HKEY_CURRENT_USER that the tests clear and write. Value "99" is set to a
    ''' time in yyyy/MM/dd HH:mm:ss form so that the last refusal message appears to have been shown
    ''' a chosen number of seconds ago.
    ''' </summary>
    Private Const StampKey As String = "Software\CKIT\BTKIT0010100SWCK2010"

    ''' <summary>
    ''' SW_REVISION is read by the stub's RevisionNumber, so setting it chooses the revision the
    ''' add-in sees. Finally clears it even when ConnectToSW throws, which leaves later tests on the
    ''' stub's default 33.0.0. Each call also replaces App with a fresh SldWorks whose active
    ''' document is a blank part.
    ''' </summary>
    Private Function Connect(ByVal revision As String) As Boolean
        Environment.SetEnvironmentVariable("SW_REVISION", revision)
        App = New SldWorks()
        App.ActiveDoc = App.OpenDoc6(Doc("p.SLDPRT", "[Properties]"), 0, 1, "", 0, 0)
        Try
            Return New SwAddin().ConnectToSW(App, 1)
        Finally
            Environment.SetEnvironmentVariable("SW_REVISION", Nothing)
        End Try
    End Function

    <Fact>
    Public Sub RegistersAndUnregisters()
        ' Both the machine-wide Addins key and the per-user AddInsStartup key are named by the
        ' class GUID in braces.
        Dim guid As String = "{" & GetType(SwAddin).GUID.ToString() & "}"
        SwAddin.RegisterFunction(GetType(SwAddin))
        Using key = Registry.LocalMachine.OpenSubKey("SOFTWARE\SolidWorks\Addins\" & guid)
            Assert.Equal("BrinoNix", key.GetValue("Title"))
        End Using
        Using key = Registry.CurrentUser.OpenSubKey("Software\SolidWorks\AddInsStartup\" & guid)
            Assert.Equal(1, key.GetValue(Nothing))
        End Using
        SwAddin.UnregisterFunction(GetType(SwAddin))
        Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\SolidWorks\Addins\" & guid))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\SolidWorks\AddInsStartup\" & guid))
    End Sub

    <Fact>
    Public Sub RevisionGateRefusesUnsupportedRevisions()
        ' Deleting the stamp first (False means no error when it is absent) makes the first
        ' refusal show its message.
        Registry.CurrentUser.DeleteSubKeyTree(StampKey, False)
        Using dialogs As New Dialogs()
            Assert.False(Connect("30.0.0"))
            Assert.Equal({"現在、使用中のツールはSolidWorks2025対応版です。" & vbCr & vbCr & "未対応バージョンのため、組込を中止します。"}, dialogs.Seen)
            ' A second try within 30 s of the message is refused silently.
            Registry.CurrentUser.OpenSubKey(StampKey, True).SetValue("99", Format(Now.AddSeconds(-5), "yyyy'/'MM'/'dd HH':'mm':'ss"))
            Assert.False(Connect("30.0.0"))
            Assert.Single(dialogs.Seen)
            ' Sixty seconds back is outside the 30 s window, so the third refusal, for revision
            ' 34.0.0, shows a second message, one naming SolidWorks2026.
            Registry.CurrentUser.OpenSubKey(StampKey, True).SetValue("99", Format(Now.AddSeconds(-60), "yyyy'/'MM'/'dd HH':'mm':'ss"))
            Assert.False(Connect("34.0.0"))
            Assert.EndsWith("SolidWorks2026は、未対応バージョンのため、組込を中止します。", dialogs.Seen(1))
            Assert.Empty(App.MenuItems)
        End Using
    End Sub

    <Fact>
    Public Sub LicenceRefusesLoadingAndEveryLicensedCommand()
        Using dialogs As New Dialogs()
            ' Revision 33.0.0 (SolidWorks 2025, the version the refusal message names as
            ' supported) still fails to load, yet shows nothing. Each licensed command called
            ' afterwards shows its own message, in call order.
            Assert.False(Connect("33.0.0"))
            Assert.Empty(App.MenuItems)
            Assert.Empty(dialogs.Seen)
            Dim addin As New SwAddin()
            addin.EditProperty()
            addin.PririmexLkcheck()
            addin.PririmexLHenkyaku()
            Assert.Equal({"ライセンスの取得ができないため実行できません。", "ライセンスの取得ができないため残日数を表示できません。", "ライセンスの返却ができませんでした。"}, dialogs.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub UnloadRemovesOnlyThePartAndAssemblyItems()
        Dim addin As New SwAddin()
        App = New SldWorks()
        ' Loading fails here, so the menu items are added by hand. Unloading then removes the part
        ' and assembly items and leaves the swDocNONE licence item.
        Assert.False(addin.ConnectToSW(App, 1))
        App.AddMenuItem4(swDocumentTypes_e.swDocPART, 1, "プロパティ編集登録ツール@コレクションキットR", 0, "EditProperty", "", "", "")
        App.AddMenuItem4(swDocumentTypes_e.swDocASSEMBLY, 1, "プロパティ編集登録ツール@コレクションキットR", 0, "EditProperty", "", "", "")
        App.AddMenuItem3(swDocumentTypes_e.swDocNONE, 1, "ライセンス返却@コレクションキットR", -1, "PririmexLHenkyaku", "", "", "")
        Assert.True(addin.DisconnectFromSW())
        Assert.Equal({"ライセンス返却@コレクションキットR"}, App.MenuItems.Select(Function(m) m.Item2))
    End Sub
End Class
