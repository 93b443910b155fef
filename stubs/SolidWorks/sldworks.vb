' Stand-in for the SolidWorks application and its documents (SolidWorks.Interop.sldworks), holding
' only the members the add-in calls. A document is a UTF-8 text file (the README gives its form);
' an open document is kept in memory, and property changes are never saved.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Public Class SldWorks
        Private ReadOnly openDocs As New Dictionary(Of String, ModelDoc2)(StringComparer.OrdinalIgnoreCase)
        Private callbacks As Object
        ''' <summary>Menu items added and not removed: document type, "item@menu" text and callback.</summary>
        Public ReadOnly MenuItems As New List(Of Tuple(Of Integer, String, String))
        Public Property ActiveDoc As Object

        Public Function SetAddinCallbackInfo(ByVal ModuleHandle As Integer, ByVal AddinCallbacks As Object, ByVal Cookie As Integer) As Boolean
            callbacks = AddinCallbacks
            Return True
        End Function

        ''' <summary>The revision comes from SW_REVISION, else a supported one.</summary>
        Public Function RevisionNumber() As String
            ' SolidWorks reports the revision of the running application; here it is fixed unless
            ' the variable is set, which lets the tests choose which revision the add-in sees.
            Dim revision As String = Environment.GetEnvironmentVariable("SW_REVISION")
            Return If(String.IsNullOrEmpty(revision), "33.0.0", revision)
        End Function

        Public Function AddMenuItem3(ByVal DocumentType As Integer, ByVal Cookie As Integer, ByVal MenuItem As String, ByVal Position As Integer, ByVal MenuCallback As String, ByVal MenuEnableMethod As String, ByVal HintString As String, ByVal BitmapFileName As String) As Integer
            ' Cookie, Position, the enable method, the hint and the bitmap are ignored here, while
            ' SolidWorks uses Position to place the item in its menu and calls the enable method
            ' to decide whether the item can be chosen.
            MenuItems.Add(Tuple.Create(DocumentType, MenuItem, MenuCallback))
            Return MenuItems.Count - 1
        End Function

        Public Function AddMenuItem4(ByVal DocumentType As Integer, ByVal Cookie As Integer, ByVal MenuItem As String, ByVal Position As Integer, ByVal MenuCallback As String, ByVal MenuEnableMethod As String, ByVal HintString As String, ByVal BitmapFileName As String) As Integer
            Return AddMenuItem3(DocumentType, Cookie, MenuItem, Position, MenuCallback, MenuEnableMethod, HintString, BitmapFileName)
        End Function

        Public Function RemoveMenu(ByVal DocType As Integer, ByVal MenuItemString As String, ByVal CallbackFcnAndModule As String) As Boolean
            Return MenuItems.RemoveAll(Function(m) m.Item1 = DocType AndAlso m.Item2 = MenuItemString) > 0
        End Function

        Public Function Frame() As Frame
            Return New Frame(Me)
        End Function

        ''' <summary>What SolidWorks does when a menu item is clicked: runs its callback by name.</summary>
        Public Function RunMenuItem(ByVal itemName As String) As Boolean
            For Each item In MenuItems
                If item.Item2.Split("@"c)(0) = itemName AndAlso item.Item3 <> "" Then
                    CallByName(callbacks, item.Item3, CallType.Method)
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>Hands back the document already open under the path, else reads the file.</summary>
        Public Function OpenDoc6(ByVal FileName As String, ByVal Type As Integer, ByVal Options As Integer, ByVal Configuration As String, ByRef Errors As Integer, ByRef Warnings As Integer) As ModelDoc2
            ' Type, Options and Configuration are ignored, so the document always comes up in the
            ' first configuration read from its file, whereas SolidWorks opens it in the
            ' configuration named by that argument.
            Dim fullPath As String = Path.GetFullPath(FileName.Replace("\", "/"))
            Errors = 0
            Warnings = 0
            If Not openDocs.ContainsKey(fullPath) Then
                If Not File.Exists(fullPath) Then
                    Errors = 2 'swFileNotFoundError
                    Return Nothing
                End If
                openDocs(fullPath) = New ModelDoc2(Me, fullPath)
            End If
            Return openDocs(fullPath)
        End Function
    End Class

    Public Class Frame
        Private ReadOnly app As SldWorks

        Friend Sub New(ByVal app As SldWorks)
            Me.app = app
        End Sub

        Public Function GetSubMenuCount(ByVal DocType As Integer, ByVal MenuName As String) As Integer
            Return GetSubMenus(DocType, MenuName).Length
        End Function

        Public Function GetSubMenus(ByVal DocType As Integer, ByVal MenuName As String) As Object
            Return (From m In app.MenuItems
                    Where m.Item1 = DocType AndAlso m.Item2.EndsWith("@" & MenuName) AndAlso Not m.Item2.StartsWith("@")
                    Select m.Item2.Split("@"c)(0)).ToArray()
        End Function
    End Class

    Public Class ModelDoc2
        Private ReadOnly app As SldWorks
        Private ReadOnly fullPath As String
        Private ReadOnly configurations As New List(Of Configuration)
        Friend ReadOnly FileProperties As New CustomPropertyManager
        Private saveFlag As Boolean
        Friend ReadOnly ComponentEntries As New List(Of Dictionary(Of String, String))

        Friend Sub New(ByVal app As SldWorks, ByVal fullPath As String)
            Me.app = app
            Me.fullPath = fullPath
            Dim target As CustomPropertyManager = Nothing
            Dim entry As Dictionary(Of String, String) = Nothing
            For Each raw As String In File.ReadAllLines(fullPath, System.Text.Encoding.UTF8)
                Dim line As String = raw.Trim()
                If line = "" OrElse line.StartsWith(";") Then Continue For
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    Dim section As String = line.Substring(1, line.Length - 2).Trim()
                    target = Nothing
                    entry = Nothing
                    If section = "Properties" Then
                        target = FileProperties
                    ElseIf section.StartsWith("Configuration ") Then
                        configurations.Add(New Configuration(Me, section.Substring(14).Trim()))
                        target = configurations.Last().CustomPropertyManager
                    ElseIf section.StartsWith("Component ") Then
                        entry = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"Name", section.Substring(10).Trim()}}
                        ComponentEntries.Add(entry)
                    End If
                    Continue For
                End If
                Dim eq As Integer = line.IndexOf("="c)
                If eq < 0 Then Continue For
                If target IsNot Nothing Then target.Add3(line.Substring(0, eq).Trim(), swCustomInfoType_e.swCustomInfoText, line.Substring(eq + 1).Trim(), 1)
                If entry IsNot Nothing Then entry(line.Substring(0, eq).Trim()) = line.Substring(eq + 1).Trim()
            Next
            If configurations.Count = 0 Then configurations.Add(New Configuration(Me, "Default"))
        End Sub

        Friend Function OpenChild(ByVal relativePath As String) As ModelDoc2
            Return app.OpenDoc6(Path.Combine(Path.GetDirectoryName(fullPath), relativePath.Replace("\", "/")), 0, 1, "", 0, 0)
        End Function

        Public ReadOnly Property Extension As ModelDocExtension
            Get
                Return New ModelDocExtension(Me)
            End Get
        End Property

        Public ReadOnly Property ConfigurationManager As ConfigurationManager
            Get
                ' The active configuration is always the first one in the file, or "Default" when
                ' the file has none; SolidWorks reports whichever configuration is currently
                ' shown, so switching configurations cannot be imitated with this stub.
                Return New ConfigurationManager(configurations(0))
            End Get
        End Property

        Public Function GetSaveFlag() As Boolean
            Return saveFlag
        End Function

        Public Sub SetSaveFlag()
            saveFlag = True
        End Sub

        ''' <summary>Stand-in documents have no external references.</summary>
        Public Function GetExternalReferenceName() As String
            Return ""
        End Function

        Public Function GetActiveConfiguration() As Object
            Return configurations(0)
        End Function

        Public Function GetConfigurationNames() As Object
            Return configurations.Select(Function(c) c.Name).ToArray()
        End Function

        Public Function GetConfigurationCount() As Integer
            Return configurations.Count
        End Function

        Public Function GetConfigurationByName(ByVal Name As String) As Object
            Return configurations.FirstOrDefault(Function(c) c.Name = Name)
        End Function

        ''' <summary>Backslashes, as SolidWorks gives on Windows.</summary>
        Public Function GetPathName() As String
            Return fullPath.Replace("/", "\")
        End Function

        ''' <summary>The tree: an origin, then one Reference feature per component, in file order.</summary>
        Public Function FirstFeature() As Object
            Dim first As New Feature("Origin", "OriginProfileFeature")
            Dim last As Feature = first
            For Each entry In ComponentEntries
                last.NextFeature = New Feature(entry("Name"), "Reference")
                last = last.NextFeature
            Next
            Return first
        End Function

        Private Iterator Function AllComponents(ByVal comp As Component2) As IEnumerable(Of Component2)
            For Each child As Component2 In comp.GetChildren()
                Yield child
                For Each grandChild In AllComponents(child)
                    Yield grandChild
                Next
            Next
        End Function

        Public Function GetLightWeightComponentCount() As Integer
            Return AllComponents(configurations(0).GetRootComponent()).Count(Function(c) c.GetSuppression() = swComponentSuppressionState_e.swComponentLightweight)
        End Function

        Public Function ResolveAllLightWeightComponents(ByVal WarnUser As Boolean) As Integer
            ' WarnUser is ignored and nothing is shown; SolidWorks displays a warning to the user
            ' first when it is True.
            For Each comp In AllComponents(configurations(0).GetRootComponent())
                If comp.GetSuppression() = swComponentSuppressionState_e.swComponentLightweight Then
                    comp.SetSuppression2(swComponentSuppressionState_e.swComponentFullyResolved)
                End If
            Next
            Return 0
        End Function
    End Class

    Public Class ModelDocExtension
        Private ReadOnly doc As ModelDoc2

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        ''' <summary>"" gives the file's properties, a name that configuration's, else Nothing.</summary>
        Public ReadOnly Property CustomPropertyManager(ByVal ConfigName As String) As CustomPropertyManager
            Get
                If ConfigName = "" Then
                    Return doc.FileProperties
                End If
                Dim config As Configuration = doc.GetConfigurationByName(ConfigName)
                Return If(config Is Nothing, Nothing, config.CustomPropertyManager)
            End Get
        End Property
    End Class

    Public Class ConfigurationManager
        Public ReadOnly Property ActiveConfiguration As Configuration

        Friend Sub New(ByVal active As Configuration)
            ActiveConfiguration = active
        End Sub
    End Class

    Public Class Configuration
        Private ReadOnly doc As ModelDoc2
        Private root As Component2
        Public ReadOnly Property Name As String
        Public ReadOnly Property CustomPropertyManager As New CustomPropertyManager

        Friend Sub New(ByVal doc As ModelDoc2, ByVal name As String)
            Me.doc = doc
            Me.Name = name
        End Sub

        Public Function GetRootComponent() As Object
            If root Is Nothing Then root = New Component2(doc, "", Name, New Dictionary(Of String, String))
            Return root
        End Function
    End Class

    Public Class CustomPropertyManager
        Private ReadOnly values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly names As New List(Of String)

        Public ReadOnly Property Count As Integer
            Get
                Return names.Count
            End Get
        End Property

        ''' <summary>Nothing when there are no properties.</summary>
        Public Function GetNames() As Object
            Return If(names.Count = 0, Nothing, names.ToArray())
        End Function

        ''' <summary>Adds or replaces the value; 0 is success, 1 a failure (a property needs a name).</summary>
        Public Function Add3(ByVal FieldName As String, ByVal FieldType As Integer, ByVal FieldValue As String, ByVal OverwriteExisting As Integer) As Integer
            If FieldName = "" Then Return 1
            ' FieldType and OverwriteExisting are ignored: every value is kept as text, and an
            ' existing name is always given the new value while keeping its first position in
            ' GetNames. SolidWorks instead honours OverwriteExisting and can leave an existing
            ' property unchanged.
            If Not values.ContainsKey(FieldName) Then names.Add(FieldName)
            values(FieldName) = FieldValue
            Return 0
        End Function

        ''' <summary>0 when deleted, 1 when there was no such property.</summary>
        Public Function Delete2(ByVal FieldName As String) As Integer
            If Not values.Remove(FieldName) Then Return 1
            names.RemoveAll(Function(n) String.Equals(n, FieldName, StringComparison.OrdinalIgnoreCase))
            Return 0
        End Function

        ''' <summary>The stored text and the evaluated text, which is the same text here.</summary>
        Public Sub Get2(ByVal FieldName As String, ByRef ValOut As String, ByRef ResolvedValOut As String)
            If Not values.TryGetValue(FieldName, ValOut) Then ValOut = ""
            ResolvedValOut = ValOut
        End Sub

        ''' <summary>Stand-in properties are never linked to another document's.</summary>
        Public Function Get6(ByVal FieldName As String, ByVal UseCached As Boolean, ByRef ValOut As String, ByRef ResolvedValOut As String, ByRef WasResolved As Boolean, ByRef LinkToProperty As Boolean) As Integer
            Get2(FieldName, ValOut, ResolvedValOut)
            WasResolved = False
            LinkToProperty = False
            Return If(values.ContainsKey(FieldName), 0, 1)
        End Function
    End Class

    ''' <summary>
    ''' A component: the root of an assembly (owner given) or one [Component] entry of its parent's
    ''' document. GetChildren gives the children sorted by name; the feature tree keeps file order.
    ''' </summary>
    Public Class Component2
        Private ReadOnly entry As Dictionary(Of String, String)
        Private ReadOnly doc As ModelDoc2
        Private children As Object()
        Private state As Integer
        Public ReadOnly Property Name As String
        Public ReadOnly Property ReferencedConfiguration As String
        Public ReadOnly Property ExcludeFromBOM As Boolean
        Public ReadOnly Property Visible As Boolean

        Friend Sub New(ByVal owner As ModelDoc2, ByVal name As String, ByVal configuration As String, ByVal entry As Dictionary(Of String, String))
            Me.doc = owner
            Me.Name = name
            Me.entry = entry
            ReferencedConfiguration = configuration
            Dim stateText As String = Nothing
            entry.TryGetValue("State", stateText)
            Select Case LCase(stateText)
                Case "suppressed" : state = swComponentSuppressionState_e.swComponentSuppressed
                Case "lightweight" : state = swComponentSuppressionState_e.swComponentLightweight
                Case Else : state = swComponentSuppressionState_e.swComponentFullyResolved
            End Select
            ExcludeFromBOM = Flag("ExcludeFromBOM", False)
            Visible = Flag("Visible", True)
        End Sub

        Private Function Flag(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
            Dim text As String = Nothing
            Return If(entry.TryGetValue(key, text), text = "1", defaultValue)
        End Function

        ''' <summary>None for a component whose file was not found.</summary>
        Public Function GetChildren() As Object
            If doc Is Nothing Then Return New Object() {}
            If children Is Nothing Then
                Dim prefix As String = If(Name = "", "", Name & "/")
                children = (From e In doc.ComponentEntries
                            Let childDoc = doc.OpenChild(e("File"))
                            Let config = If(e.ContainsKey("Configuration"), e("Configuration"), childDoc?.ConfigurationManager.ActiveConfiguration.Name)
                            Let child = New Component2(childDoc, prefix & e("Name"), config, e)
                            Order By child.Name Select CObj(child)).ToArray()
            End If
            Return children
        End Function

        Public Function GetPathName() As String
            Return doc.GetPathName()
        End Function

        Public Function GetSuppression() As Integer
            Return state
        End Function

        Public Function SetSuppression2(ByVal State As Integer) As Integer
            Me.state = State
            Return 1 'swSuppressionChangeOk
        End Function

        Public Function IsEnvelope() As Boolean
            Return Flag("Envelope", False)
        End Function

        ''' <summary>Nothing while the component is suppressed or lightweight, as in SolidWorks.</summary>
        Public Function GetModelDoc2() As Object
            Return If(state = swComponentSuppressionState_e.swComponentFullyResolved, doc, Nothing)
        End Function

        Public Function GetModelDoc() As Object
            Return GetModelDoc2()
        End Function
    End Class

    Public Class Feature
        Private ReadOnly typeName As String
        Public ReadOnly Property Name As String
        Friend NextFeature As Feature

        Friend Sub New(ByVal name As String, ByVal typeName As String)
            Me.Name = name
            Me.typeName = typeName
        End Sub

        Public Function GetTypeName() As String
            Return typeName
        End Function

        Public Function GetTypeName2() As String
            Return typeName
        End Function

        Public Function GetNextFeature() As Object
            Return NextFeature
        End Function

        ''' <summary>The stand-in keeps no feature-specific objects.</summary>
        Public Function GetSpecificFeature2() As Object
            Return Nothing
        End Function
    End Class
End Namespace
