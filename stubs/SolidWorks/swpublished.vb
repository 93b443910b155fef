' Stand-in for SolidWorks' add-in contract (SolidWorks.Interop.swpublished) and its registration
' attribute (SolidWorksTools).
Namespace SolidWorks.Interop.swpublished
    Public Interface SwAddin
        Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean
        Function DisconnectFromSW() As Boolean
    End Interface
End Namespace

Namespace SolidWorksTools
    <AttributeUsage(AttributeTargets.Class)>
    Public Class SwAddinAttribute
        Inherits Attribute
        Public Property Description As String
        Public Property Title As String
        Public Property LoadAtStartup As Boolean
    End Class
End Namespace
