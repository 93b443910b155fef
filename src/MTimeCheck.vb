Imports Microsoft.Win32

''' <summary>
''' Registry value "01" holds the last run time, "02" the result of the last check, and "03"
''' when the countdown notice was last shown.
''' </summary>
Module MTimeCheck

    Public Const PROGRAM_ID As String = "BTKIT0010100SWCK2010"
    Public Const FLAG_TRIAL As String = "0" '0 : trial 1 : not trial
    Public Const SW_TERGET_VERSION As String = "SW2023/SW2024/SW2025"
    Public Const TRIAL_DURATION As String = "30"

    Private Declare Function sShowCountDownDialog Lib "btm64si.dll" (ByVal szProgramID As String, ByVal sMode As String) As Boolean
    Private Declare Function swRegularLicenseCheck2 Lib "btm64si.dll" (ByVal szProgramID As String) As Boolean
    Private Declare Function sEnviromentInitialize Lib "btm64si.dll" (ByVal szProgramID As String, ByVal szTrialOnly As String, ByVal szTarget As String, ByVal szUseDay As String) As Boolean
    Private Declare Function sLicenseReturn Lib "btm64si.dll" (ByVal szProgramID As String) As Boolean

    ''' <summary>
    ''' Returns False on any failed check or exception. Otherwise it returns True, or the
    ''' dialog's result when the notice is due.
    ''' </summary>
    Public Function LicCheck(ByVal isBootSequence As Boolean) As Boolean
        Dim lastCheckDate As Date
        Dim lastRun, lastcheck, lastRunning As String
        Dim offset As TimeSpan
        Try
            Dim regKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey _
                ("Software\CKIT\" + PROGRAM_ID, True)

            If regKey Is Nothing Then
                regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey _
                ("Software\CKIT\" + PROGRAM_ID)

                ' This is first time to run, so no data is saved, so default date is chosen
                regKey.SetValue("01", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
                regKey.SetValue("02", "Collection Kit")
                regKey.SetValue("03", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))

                ' A new key has no notice time, so DefautDate is used as the last time the
                ' notice was shown.
                lastRunning = CStr(DefautDate)
            Else
                lastRun = regKey.GetValue("01", DefautDate)
                lastcheck = regKey.GetValue("02", "Colection Kit")
                lastRunning = regKey.GetValue("03", DefautDate)
                lastCheckDate = CDate(lastRun)
                ' check the current time whether it's before the last run date, and whether the last 
                ' running process has ended before shorter than 30 seconds from now
                ' This code is added to avoid the case that some one intently change the time in the clock
                offset = CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - lastCheckDate
                ' At boot, if the last check failed and the last run was 0 to 30 seconds ago,
                ' it refuses at once. For example, a last run at 10:00:00 and now 10:00:20
                ' gives 20 s.
                If (isBootSequence AndAlso _
                    lastcheck = "Colection Kit" AndAlso _
                    offset.TotalSeconds >= 0) And _
                    offset.TotalSeconds <= 30 Then
                    ' This return still passes through Finally, so "01" is refreshed and a
                    ' quick retry falls in the window again.
                    Return False
                End If
            End If
            ' See if the entry for SupressCountDown has been made in the Registry
            ' if not, set up the Registry so the CountDown message will be suppressed
            Dim RegKD As RegistryKey = _
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\BTINFOX\" & PROGRAM_ID, True)
            ' The key is only created when absent, so an existing suppression value is never
            ' overwritten.
            If RegKD Is Nothing Then
                RegKD = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\BTINFOX\" & PROGRAM_ID)
                RegKD.SetValue("SupressCountDownMessage", "1")
            End If

            '' check if PROGRAM_ID has been registered
            If Not sEnviromentInitialize(PROGRAM_ID, FLAG_TRIAL, SW_TERGET_VERSION, TRIAL_DURATION) Then
                regKey.SetValue("02", "Colection Kit")
                Return False ' Quit the process
            End If

            If Not swRegularLicenseCheck2(PROGRAM_ID) Then
                regKey.SetValue("02", "Colection Kit")
                Return False
                'Quit process
            End If

            My.Computer.FileSystem.CreateDirectory("c:\Pririmex_SWUtility")

            regKey.SetValue("02", "Collection Kit")

            '########################################################################################
            '' this subroutine determines whether or not another warning
            '' poup will be displayed since the last one was displayed
            '########################################################################################
            If Not NeedShowCountDown(CDate(lastRunning)) Then
                ' "03" is written only when the notice is about to be shown, so it appears at
                ' most once per calendar day.
                Return True
            End If

            '########################################################################################
            '' record the datetime
            '' before the countdown message is presented
            '########################################################################################
            regKey.SetValue("03", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))

            '########################################################################################
            '' display the countdown message
            '########################################################################################
            Return sShowCountDownDialog(PROGRAM_ID, "0")

        Catch
            ' A bad stored date or a failing library call also counts as a failed check.
            Dim regKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\" + PROGRAM_ID, True)
            If Not regKey Is Nothing Then
                regKey.SetValue("02", "Colection Kit")
            End If
            Return False
        Finally
            ' save and update the current time
            Dim regKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\" + PROGRAM_ID, True)
            If Not regKey Is Nothing Then
                regKey.SetValue("01", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))
            End If
        End Try
    End Function

    Private Function NeedShowCountDown(ByVal lastCheckdate As Date) As Boolean
        ' This counts from midnight of the stored day. For example, 23:00 one day to 00:30 the
        ' next gives Days = 1.
        Return (CDate(Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss")) - lastCheckdate.Date).Days > 0
    End Function

    ''' <summary>
    ''' 残日数表示: the library's countdown dialog shows the licence's remaining days.
    ''' </summary>
    Public Sub Lkcheck()
        Try
            If sEnviromentInitialize(PROGRAM_ID, FLAG_TRIAL, SW_TERGET_VERSION, TRIAL_DURATION) AndAlso
                sShowCountDownDialog(PROGRAM_ID, "0") Then
                Return
            End If
        Catch
        End Try
        MsgBox("ライセンスの取得ができないため残日数を表示できません。", vbExclamation, "ＣＡＤ便利ツール")
    End Sub

    ''' <summary>
    ''' ライセンス返却: returns the licence through the library.
    ''' </summary>
    Public Sub Henkyaku()
        Try
            If sEnviromentInitialize(PROGRAM_ID, FLAG_TRIAL, SW_TERGET_VERSION, TRIAL_DURATION) AndAlso
                sLicenseReturn(PROGRAM_ID) Then
                MsgBox("ライセンスを返却しました。", vbInformation, "ＣＡＤ便利ツール")
                Return
            End If
        Catch
        End Try
        MsgBox("ライセンスの返却ができませんでした。", vbExclamation, "ＣＡＤ便利ツール")
    End Sub

    ''' <summary>
    ''' This is the fallback when "01" or "03" is missing. It is parsed with the current
    ''' culture.
    ''' </summary>
    Public ReadOnly DefautDate As Date = CDate("2010/03/01")
End Module
