Imports SolidWorks.Interop.sldworks

Module Ckit
    Public swApplication As SldWorks

    ''' <summary>
    ''' The active document's path, the SolidWorks revision and the active configuration's name,
    ''' joined by "???"; "" when no document is active.
    ''' </summary>
    Public Function fncGetActive() As String
        Dim swModel As ModelDoc2 = swApplication.ActiveDoc
        If swModel Is Nothing Then
            Return ""
        End If
        Return swModel.GetPathName() & "???" & swApplication.RevisionNumber() & "???" & swModel.ConfigurationManager.ActiveConfiguration.Name
    End Function
End Module
