Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Stand-in documents in a temporary folder, the add-in's files reset, and the start behind the
''' licence check that SwAddin.EditProperty makes.
''' </summary>
Public MustInherit Class AddinTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "brinonix-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly AddinFolder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Protected App As SldWorks
    Protected Form As MainForm

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        For Each name In {"BrinoNix.ini", "GridWidth.txt", "SWCK_EditProperty.txt"}
            File.Delete(Path.Combine(AddinFolder, name))
        Next
    End Sub

    Protected Function Doc(ByVal name As String, ByVal ParamArray lines() As String) As String
        File.WriteAllLines(Path.Combine(Folder, name), lines)
        Return Path.Combine(Folder, name)
    End Function

    Protected Sub Ini(ByVal ParamArray lines() As String)
        File.WriteAllLines(Path.Combine(AddinFolder, "BrinoNix.ini"), lines)
    End Sub

    ''' <summary>What EditProperty does once the licence is granted, up to the grid shown.</summary>
    Protected Function Open(ByVal docName As String) As MainForm
        If Form IsNot Nothing Then Form.Dispose()
        App = New SldWorks()
        Ckit.swApplication = App
        App.ActiveDoc = App.OpenDoc6(Path.Combine(Folder, docName), 0, 1, "", 0, 0)
        g_strCmnd = fncGetActive()
        TopModel = Ckit.swApplication.ActiveDoc
        Assert.True(TryGetIniData())
        Form = New MainForm()
        Form.Show()
        Return Form
    End Function

    ''' <summary>The visible rows' cells at the given columns, joined by "|".</summary>
    Protected Function Rows(ByVal ParamArray columns() As Integer) As String()
        Return (From row As DataGridViewRow In Form.DataGridViewMain.Rows
                Where row.Visible
                Select String.Join("|", columns.Select(Function(c) CStr(row.Cells(c).Value)))).ToArray()
    End Function

    Protected Function Column(ByVal name As String) As Integer
        Return Form.DataGridViewMain.Columns(name).Index
    End Function

    Protected Function Prop(ByVal docName As String, ByVal config As String, ByVal name As String) As String
        Dim value As String = "", resolved As String = ""
        App.OpenDoc6(Path.Combine(Folder, docName), 0, 1, "", 0, 0).Extension.CustomPropertyManager(config).Get2(name, value, resolved)
        Return value
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing Then Form.Dispose()
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' Answers the program's own dialogs in turn while it runs: a message box by the button text given,
''' a file dialog by typing the path given, any other dialog by the action given. Seen holds the
''' message boxes' texts.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly replies As New Queue(Of Object)
    Private ReadOnly timer As New Timer With {.Interval = 100}
    Private ReadOnly busy As New HashSet(Of Form)
    Private failure As Exception

    Public Sub New(ByVal ParamArray replies() As Object)
        For Each reply In replies
            Me.replies.Enqueue(reply)
        Next
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible AndAlso Not busy.Contains(f)).ToList()
            Dim reply As Object = If(replies.Count > 0, replies.Dequeue(), "OK")
            Dim buttons = dialog.Controls.OfType(Of Button)().ToList()
            If dialog.GetType().Name = "MessageBoxForm" Then
                Seen.Add(CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)))
                Dim button = buttons.FirstOrDefault(Function(b) b.Text = CStr(reply))
                If button Is Nothing Then button = buttons.First()
                button.PerformClick()
            ElseIf TypeOf reply Is Action(Of Form) Then
                ' Run outside the tick, so that the timer answers the dialogs the action opens.
                busy.Add(dialog)
                dialog.BeginInvoke(New MethodInvoker(Sub()
                                                         Try
                                                             CType(reply, Action(Of Form))(dialog)
                                                         Catch ex As Exception
                                                             failure = ex
                                                             dialog.Close()
                                                         End Try
                                                         busy.Remove(dialog)
                                                     End Sub))
            Else
                dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = CStr(reply)
                buttons.First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
            End If
        Next
    End Sub

    ''' <summary>Stops answering; an assertion or error of an action is raised here.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
        If failure IsNot Nothing Then Throw New Exception("A dialog action failed", failure)
    End Sub
End Class
