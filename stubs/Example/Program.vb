' Does SolidWorks' part, with the stand-in: opens the document named on the command line, makes it
' the active one, loads the add-in and runs its menu item プロパティ編集登録ツール.
Imports SolidWorks.Interop.sldworks

Module Program
    Function Main(ByVal args() As String) As Integer
        Dim app As New SldWorks()
        Dim errors, warnings As Integer
        app.ActiveDoc = app.OpenDoc6(args(0), 0, 1, "", errors, warnings)
        If app.ActiveDoc Is Nothing Then
            Console.WriteLine("Cannot open " & args(0))
            Return 1
        End If
        Dim addin As New BrinoNix.SwAddin()
        If Not addin.ConnectToSW(app, 1) Then
            Console.WriteLine("The add-in refused to load.")
            Return 2
        End If
        app.RunMenuItem(BrinoNix.SwAddin.TOOLNAME)
        addin.DisconnectFromSW()
        Return 0
    End Function
End Module
