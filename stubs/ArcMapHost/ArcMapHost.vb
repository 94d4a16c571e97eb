' Stand-in for ArcMap: a short host that does ArcMap's part for the add-in and no more. It loads the
' shapefiles named on its command line as feature layers of the focus map of a new document in a new
' application, then starts one command, the toolbar control, a menu, a toolbar or a geoprocessing tool.
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI

Module ArcMapHost

    Private Const Usage As String = "Usage: ArcMapHost [file.shp ...] [--overwrite] [--editing] [--close-after SECONDS] " &
        "(--command PROGID | --control PROGID | --menu PROGID | --toolbar PROGID | --tool CLASS [value|# ...])"

    ''' <summary>The add-in's assembly, where the host looks for classes.</summary>
    Private ReadOnly AddIn As Assembly = GetType(AlviLor.ETGWMenu).Assembly

    Function Main(args As String()) As Integer
        Dim kind As String = Nothing, target As String = Nothing
        Dim shapefiles As New List(Of String), values As New List(Of String)
        Dim overwrite, editing As Boolean
        Dim closeAfter As Double = 0
        Dim i = 0
        While i < args.Length
            Select Case args(i)
                Case "--command", "--control", "--menu", "--toolbar", "--tool"
                    If i + 1 >= args.Length Then Exit While
                    kind = args(i) : target = args(i + 1) : i += 1
                Case "--overwrite" : overwrite = True
                Case "--editing" : editing = True
                Case "--close-after"
                    If i + 1 >= args.Length Then Exit While
                    closeAfter = Double.Parse(args(i + 1), CultureInfo.InvariantCulture) : i += 1
                Case Else
                    If kind = "--tool" Then values.Add(args(i)) Else shapefiles.Add(args(i))
            End Select
            i += 1
        End While
        If i < args.Length OrElse args.Length = 0 Then
            Console.WriteLine(Usage)
            Return 2
        End If

        ' Errors reach the host's Catch instead of a WinForms error dialog that would wait for a click.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        If closeAfter > 0 Then StartCloseTimer(closeAfter)
        Try
            Dim app As New ESRI.ArcGIS.ArcMap.ApplicationClass()
            Dim map = CType(app.Document, IMxDocument).FocusMap
            Dim workspace As IWorkspace = Nothing
            For Each path In shapefiles
                workspace = New ShapefileWorkspaceFactoryClass().OpenFromFile(IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)), 0)
                Dim layer As IFeatureLayer = New FeatureLayerClass()
                layer.Name = IO.Path.GetFileNameWithoutExtension(path)
                layer.FeatureClass = CType(workspace, IFeatureWorkspace).OpenFeatureClass(layer.Name)
                map.AddLayer(CType(layer, ILayer))
                Console.WriteLine("Layer " & layer.Name & ": " & layer.FeatureClass.FeatureCount(Nothing) & " features")
            Next
            Console.WriteLine("Map " & map.Name & ": " & map.LayerCount & " layers")
            Dim envMgr As IGPEnvironmentManager = New GPEnvironmentManagerClass()
            If overwrite Then
                CType(envMgr, IGeoProcessorSettings).OverwriteOutput = True
                Console.WriteLine("OverwriteOutput: True")
            End If
            If editing Then
                Dim editor = CType(app.FindExtensionByName("ESRI Object Editor"), IEditor)
                editor.StartEditing(workspace)
                Console.WriteLine("Edit session started: " & editor.EditState.ToString())
            End If

            Select Case kind
                Case "--command" : RunCommand(app, target)
                Case "--control" : RunControl(app, target)
                Case "--menu", "--toolbar" : ListBar(target)
                Case "--tool" : RunTool(target, values, envMgr)
            End Select
            Return 0
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.GetType().Name & ": " & ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' The host's CreateObject (there is no COM): a new object of the add-in's class whose ProgId
    ''' attribute or full name is progId, Nothing when no class fits.
    ''' </summary>
    Function CreateObject(progId As String) As Object
        For Each type In AddIn.GetTypes()
            Dim attribute = CType(System.Attribute.GetCustomAttribute(type, GetType(ProgIdAttribute)), ProgIdAttribute)
            If String.Equals(type.FullName, progId, StringComparison.OrdinalIgnoreCase) OrElse
               (attribute IsNot Nothing AndAlso String.Equals(attribute.Value, progId, StringComparison.OrdinalIgnoreCase)) Then
                Return Activator.CreateInstance(type)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Makes the command, OnCreate(app), then OnClick only when it is enabled.</summary>
    Sub RunCommand(app As IApplication, progId As String)
        Dim command = CreateCommand(app, progId)
        If command Is Nothing Then Return
        If command.Enabled Then
            Console.WriteLine("OnClick")
            command.OnClick()
            Console.WriteLine("OnClick returned")
        Else
            Console.WriteLine("Not enabled: OnClick not called")
        End If
    End Sub

    ''' <summary>Makes the toolbar control, OnCreate(app), reads hWnd and shows that window in a toolbar window.</summary>
    Sub RunControl(app As ESRI.ArcGIS.ArcMap.Application, progId As String)
        Dim command = CreateCommand(app, progId)
        Dim toolControl = TryCast(command, IToolControl)
        If toolControl Is Nothing Then
            If command IsNot Nothing Then Console.WriteLine(progId & " is no tool control")
            Return
        End If
        Dim handle = toolControl.hWnd
        Console.WriteLine("hWnd: " & handle)
        If handle = 0 Then Return
        Dim window = Control.FromHandle(New IntPtr(handle))
        If window Is Nothing Then
            Console.WriteLine("hWnd is no window of this process")
            Return
        End If
        Dim toolbar As New Form With {.Text = "ArcMap toolbar", .FormBorderStyle = FormBorderStyle.FixedToolWindow, .ClientSize = window.Size}
        toolbar.Controls.Add(window)
        app.hWnd = toolbar.Handle.ToInt32()
        Console.WriteLine("Showing the control in the toolbar window")
        Application.Run(toolbar)
        app.hWnd = 0
    End Sub

    ''' <summary>Lists a menu's or toolbar's caption and items, and whether each item's ProgId makes a command.</summary>
    Sub ListBar(progId As String)
        Dim bar = CreateObject(progId)
        If bar Is Nothing Then
            Console.WriteLine("No class has ProgId " & progId)
            Return
        End If
        Dim menu = TryCast(bar, IMenuDef), toolbar = TryCast(bar, IToolBarDef)
        If menu Is Nothing AndAlso toolbar Is Nothing Then
            Console.WriteLine(progId & " is neither a menu nor a toolbar")
            Return
        End If
        Dim count = If(menu IsNot Nothing, menu.ItemCount, toolbar.ItemCount)
        Console.WriteLine("Caption: " & If(menu IsNot Nothing, menu.Caption, toolbar.Caption))
        For i = 0 To count - 1
            Dim item As IItemDef = New ItemDef()
            If menu IsNot Nothing Then menu.GetItemInfo(i, item) Else toolbar.GetItemInfo(i, item)
            Dim made = TypeOf CreateObject(item.ID) Is ICommand
            Console.WriteLine("Item " & i & ": " & item.ID & If(item.Group, " (starts a group)", "") &
                              If(made, " - makes a command", " - makes no command"))
        Next
    End Sub

    ''' <summary>
    ''' Makes the tool by its class's full name, sets the parameter values in order ("#" leaves one
    ''' empty), validates, and executes only when the tool says it is licensed.
    ''' </summary>
    Sub RunTool(className As String, values As List(Of String), envMgr As IGPEnvironmentManager)
        Dim type = AddIn.GetType(className, False, True)
        Dim tool = If(type Is Nothing, Nothing, TryCast(Activator.CreateInstance(type), IGPFunction))
        If tool Is Nothing Then
            Console.WriteLine("No geoprocessing tool " & className)
            Return
        End If
        Dim parameters = tool.ParameterInfo
        For i = 0 To parameters.Count - 1
            Dim parameter = CType(parameters.Element(i), IGPParameter)
            If i < values.Count AndAlso values(i) <> "#" Then
                Dim message = parameter.Value.SetAsText(values(i))
                If message IsNot Nothing AndAlso message.IsError() Then Console.WriteLine("SetAsText " & i & ": " & message.Description)
            End If
            Console.WriteLine("Parameter " & i & " " & parameter.Name & " (" & parameter.Value.GetType().Name & "): " & parameter.Value.GetAsText())
        Next
        PrintMessages("Validate", tool.Validate(parameters, True, envMgr))
        If Not tool.IsLicensed() Then
            Console.WriteLine("Not licensed: Execute not run")
            Return
        End If
        Dim messages As IGPMessages = New GPMessagesClass()
        Console.WriteLine("Execute")
        tool.Execute(parameters, New CancelTrackerClass(), envMgr, messages)
        PrintMessages("Execute", messages)
    End Sub

    ''' <summary>Makes the command by ProgId and calls OnCreate(app); Nothing (said) when it cannot.</summary>
    Private Function CreateCommand(app As IApplication, progId As String) As ICommand
        Dim made = CreateObject(progId)
        Dim command = TryCast(made, ICommand)
        If command Is Nothing Then
            Console.WriteLine(If(made Is Nothing, "No class has ProgId " & progId, progId & " is no command"))
            Return Nothing
        End If
        Console.WriteLine("Command " & made.GetType().FullName & ": " & command.Caption)
        command.OnCreate(app)
        Console.WriteLine("OnCreate done, Enabled: " & command.Enabled)
        Return command
    End Function

    Private Sub PrintMessages(title As String, messages As IGPMessages)
        If messages Is Nothing Then
            Console.WriteLine(title & ": no messages")
            Return
        End If
        For i = 0 To messages.Count - 1
            Dim message = messages.GetMessage(i)
            Console.WriteLine(title & " message " & i & ": " & message.Type.ToString() & " " & message.Description)
        Next
    End Sub

    ''' <summary>Closes every open window each time the interval passes, so that runs without a user end.</summary>
    Private Sub StartCloseTimer(seconds As Double)
        Dim timer As New Timer With {.Interval = Math.Max(1, CInt(seconds * 1000))}
        AddHandler timer.Tick,
            Sub()
                For Each form In Application.OpenForms.Cast(Of Form)().ToList()
                    Console.WriteLine("Closing window: " & form.Text)
                    form.Close()
                Next
            End Sub
        timer.Start()
    End Sub

End Module
