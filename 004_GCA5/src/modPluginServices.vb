' Finds, compiles, loads and instantiates plugins. There are two kinds: ready-built DLLs, which
' FindPlugins scans, and source folders described by a compile.xml. FindCompileablePlugins and
' GetVirtualPlugin pass those folders to CompileSourcePlugin, which reads its settings through
' XMLReadPluginData (validated against plugincompiler.xsd) and builds an assembly on disk with a
' CodeDom provider. Each compiled assembly is recorded in the shared VirtualPlugins collection,
' keyed by its simple assembly name. ExamineAssembly turns each public, non-abstract type that
' implements the requested interface into an AvailablePlugin record, and CreateInstance later uses
' that record to build the object. Most failures are reported through Notify instead of being
' thrown, so callers mostly see Nothing.
Option Strict Off
Option Explicit On

Imports System.CodeDom.Compiler
Imports System.Reflection
Imports System
Imports System.IO
Imports System.Security
Imports System.Text
Imports System.Xml
Imports System.Xml.Schema
Imports GCA5.Interfaces
Imports GCA5Engine

Public Module modPluginServices

    ''' <summary>
    ''' Shared registry of compiled source plugins, keyed by the assembly name up to its first
    ''' comma. Collection.Add throws on a duplicate key. In FindCompileablePlugins that exception is
    ''' caught per file. AddVirtualPlugin removes any old entry before adding.
    ''' </summary>
    Public VirtualPlugins As New Collection

    ''' <summary>
    ''' Compiles the source plugin in strPath, registers it, and returns the matching classes. The
    ''' result is Nothing rather than an empty array when no plugin was found or compiling failed.
    ''' </summary>
    Public Function FindCompileablePlugins(ByVal strPath As String, ByVal strInterface As String) As AvailablePlugin()
        ' ==============================================
        '       Description:    Find plugins in the specified folder
        '           NOTE: All plugins in a directory must implement the same interface
        '       Parameters     -
        '       Returns        -
        ' ==============================================
        Dim astrList() As String
        Dim I As Integer
        Dim objDLL As System.Reflection.Assembly
        Dim aAvailPlugins As New ArrayList
        Dim plugins() As AvailablePlugin
        Try
            ' The pattern has no wildcard and only the top level of strPath is searched, so this
            ' gives the folder's compile.xml or an empty array.
            astrList = System.IO.Directory.GetFileSystemEntries(strPath, "compile.xml")

            For I = 0 To astrList.Length - 1
                Try
                    ' CompileSourcePlugin reports its own errors and returns Nothing on failure,
                    ' so a failed build just skips this entry.
                    objDLL = CompileSourcePlugin(strPath, astrList(I))
                    If objDLL Is Nothing Then Continue For

                    Dim myplugin As New VirtualPlugin
                    myplugin.CompiledAssembly = objDLL
                    myplugin.SourcePath = strPath

                    myplugin.FullName = objDLL.FullName
                    Dim arrSplit() As String = Split(myplugin.FullName, ",")
                    myplugin.FullName = arrSplit(0)
                    ' If that name is already registered, Add throws, the catch below reports it,
                    ' and ExamineAssembly is not run for this assembly.
                    VirtualPlugins.Add(myplugin, myplugin.FullName)

                    Call ExamineAssembly(objDLL, strInterface, aAvailPlugins)
                Catch excon As Exception
                    Notify("PluginServices: FindCompileablePlugins Exception: " & excon.Message & vbNewLine & "Stack Trace: " & vbNewLine & excon.StackTrace)
                Finally
                End Try
            Next I
        Catch ex As Exception
            ' Reached when listing the folder fails, for example when strPath does not exist. The
            ' method then returns whatever was collected so far.
            Notify("PluginServices: FindCompileablePlugins Exception: " & Err().Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
        Finally
        End Try
        ' Return array of plugins found
        ReDim plugins(aAvailPlugins.Count - 1)
        ' The ReDim above gives plugins(-1), an empty array, for a count of zero, but Nothing is
        ' returned instead, so callers must test for Nothing.
        If aAvailPlugins.Count = 0 Then
            Return Nothing
        Else
            aAvailPlugins.CopyTo(plugins)
            Return plugins
        End If
    End Function

    ''' <summary>
    ''' Builds an assembly from the sources listed in XMLFile. Their names are taken relative to
    ''' strPath. Returns the loaded assembly, or Nothing if the language is unknown or the build
    ''' fails. When compile.xml is absent or lacks a setting, the defaults of CompileablePluginData
    ''' apply: VB, and an output named compiledoutput.dll.
    ''' </summary>
    Public Function CompileSourcePlugin(ByVal strPath As String, ByVal XMLFile As String) As System.Reflection.Assembly
        ' ==============================================
        '       Description:    Compile a Plugin from source code.
        '           NOTE: Expects to find the following 'compile.xml' data structure
        '               Language. May be either "C#" or "VB"
        '               Reference(s)
        '               Source Files
        '               Output File
        '       Parameters     -
        '       Returns        -
        ' ==============================================
        Dim SourceData As New CompileablePluginData
        Dim SourceFiles() As String
        Dim I As Integer = 0
        Dim Fname As String = ""

        Notify("Compiling plugin from " & ReturnFileNameWithShorterPath(DFTypes.dfDirectory, strPath), Priority.PriorityLow)
        ' Source names from the XML are appended straight onto strPath, so it needs the trailing
        ' backslash.
        If Not strPath.EndsWith("\") Then strPath &= "\"

        Try
            ' A missing XML file leaves SourceData with its defaults and empty lists, and the
            ' build then runs with no source text.
            If FileExists(XMLFile) Then
                XMLReadPluginData(XMLFile, SourceData)
            End If
        Catch ex As Exception
            Notify("PluginServices: CompileSourcePlugin Exception: " & Err().Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
        Finally

        End Try

        Dim provider As CodeDomProvider
        Dim options As CompilerParameters
        Dim cinfo As CompilerInfo

        ReDim SourceFiles(SourceData.SourceFiles.Count - 1)

        I = 0
        Fname = ""
        If SourceData.SourceFiles.Count > 0 Then
            For Each f As String In SourceData.SourceFiles
                Fname = strPath & f
                If FileExists(Fname) Then
                    ' The encoding is detected from a byte order mark, with UTF-8 as the default.
                    SourceFiles(I) = System.IO.File.ReadAllText(Fname)
                    I += 1
                Else
                    Notify("SourceFile not found: " & Fname)
                End If
            Next
        End If

        ' The language string must be one the CodeDom configuration knows, such as "VB" or "C#".
        ' Otherwise nothing is compiled.
        If CodeDomProvider.IsDefinedLanguage(SourceData.Language) = False Then
            Notify("There is no provider configured for input language:" & SourceData.Language)
            Return Nothing
        End If
        provider = CodeDomProvider.CreateProvider(SourceData.Language)
        cinfo = CodeDomProvider.GetCompilerInfo(SourceData.Language)

        ' Starts from the configured compiler's default options before the plugin settings are
        ' applied on top.
        options = cinfo.CreateDefaultCompilerParameters()
        ' Writing to disk gives the resulting assembly a file Location. GetVirtualPlugin stores
        ' that Location as the plugin's AssemblyPath.
        options.GenerateInMemory = False
        options.IncludeDebugInformation = True
        ' Joined by plain concatenation, so CompiledPluginsFolder must already end in a separator
        ' for the file to land inside it.
        options.OutputAssembly = EngineConfig.CompiledPluginsFolder & SourceData.Output
        options.TreatWarningsAsErrors = False

        ' References arrive here after XMLReadPluginData has handled the %app% and %home% tokens.
        For Each p As String In SourceData.References
            options.ReferencedAssemblies.Add(p)
        Next

        Dim Result As CompilerResults
        Dim NewDll As Assembly

        Notify("Compiling...", Priority.PriorityLow)
        Try
            ' CompileAssemblyFromSource takes the file contents read above, not file names, so
            ' error line numbers refer to positions inside each text.
            Result = provider.CompileAssemblyFromSource(options, SourceFiles)
            ' The Errors collection also holds warnings, so only a build with real errors takes
            ' this path and returns Nothing.
            If Result.Errors.HasErrors Then
                Notify(Result.Errors.Count & " Errors!")
                For Each cErr As CompilerError In Result.Errors
                    Notify(String.Format("  Line {0}, Col {1}: Error {2} - {3}", cErr.Line, cErr.Column, cErr.ErrorNumber, cErr.ErrorText))
                Next
                Notify("Compiling Failed.")
                Return Nothing
            Else
                ' Reading CompiledAssembly loads the output file just written.
                NewDll = Result.CompiledAssembly
                Notify("Compiling Succeeded.", Priority.PriorityLow)
                Return NewDll
            End If
        Catch ex As Exception
            ' An exception during compiling is shown in a message box and then falls through to
            ' the shared failure exit.
            MessageBox.Show(ex.Message)
            GoTo errexit
        End Try
errexit:
        Notify("Compiling Failed.")
        Return Nothing
    End Function

    ''' <summary>
    ''' Reports problems in plugincompiler.xsd itself while it is being parsed.
    ''' </summary>
    Sub XMLSchemaReadingHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Notify(e.Exception.ToString() & vbLf & "line: " & e.Exception.LineNumber)
    End Sub
    ''' <summary>
    ''' Because this handler is attached, schema validation errors in compile.xml are reported here
    ''' instead of being thrown, and reading carries on.
    ''' </summary>
    Public Sub XMLValidationCallBack(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Notify(String.Format("XMLReadTagDefs: XmlReaderSettings: Read Validation Error: {0}", e.Message))
    End Sub
    ''' <summary>
    ''' Fills the caller's SourceData object in place from compile.xml. The schema is loaded first,
    ''' then the file is streamed node by node.
    ''' </summary>
    Public Sub XMLReadPluginData(ByVal FileNameWithPath As String, ByVal SourceData As CompileablePluginData)
        '
        Dim ReadSchema As New XmlSchemaSet
        Dim GameSchema As New XmlSchema
        ' The schema is read on every call. This line is outside the Try, so a missing xsd throws
        ' to the caller; CompileSourcePlugin catches it there.
        Dim FileReadSchema As XmlReader = XmlReader.Create(EngineConfig.BaseSystemDataFolder & "plugincompiler.xsd")
        Dim SchemaReadingHandler As New ValidationEventHandler(AddressOf XMLSchemaReadingHandler)
        GameSchema = XmlSchema.Read(FileReadSchema, SchemaReadingHandler)
        FileReadSchema.Close()
        ReadSchema.Add(GameSchema)

        Dim settings As New XmlReaderSettings
        settings.Schemas = ReadSchema
        settings.ConformanceLevel = ConformanceLevel.Auto
        settings.ValidationType = ValidationType.Schema

        ' Wire the event handler for validation.
        AddHandler settings.ValidationEventHandler, AddressOf XMLValidationCallBack

        ' Returns with SourceData untouched when the compile.xml path does not exist.
        If FileExists(FileNameWithPath) = False Then
            Notify("The 'plugincompiler.xsd' file was not found. Can't compile plugins without it.", Priority.PriorityHigh)
            Exit Sub
        End If

        Dim rootpath As String = ""
        ' The folder holding compile.xml. It is given a trailing backslash so it lines up with the
        ' backslash in the %home%\ token.
        rootpath = My.Computer.FileSystem.GetParentPath(FileNameWithPath)
        If rootpath.EndsWith("\") = False Then
            rootpath &= "\"
        End If


        Try
            Dim LastValue As String = ""
            Using reader As XmlReader = XmlReader.Create(FileNameWithPath, settings)
                While (reader.Read())
                    Select Case reader.NodeType
                        Case XmlNodeType.Element
                            ' Text nodes are assigned according to the last element opened. For
                            ' example, <source>Main.vb</source> gives Element "source" and then
                            ' Text "Main.vb", which adds "Main.vb" to SourceFiles. Language and
                            ' output are overwritten, so the last occurrence wins; source and
                            ' reference values accumulate.
                            LastValue = reader.Name
                        Case XmlNodeType.Text
                            Dim temp As String = reader.Value
                            Select Case LastValue
                                Case "language" : SourceData.Language = temp
                                Case "output" : SourceData.Output = temp
                                Case "source" : SourceData.SourceFiles.Add(temp)
                                Case "reference"
                                    ' Under Option Strict Off, a nonzero InStr position counts as
                                    ' True. Only text containing % is passed to ReplaceAll, with
                                    ' %app%\ paired with the base program folder and %home%\
                                    ' paired with rootpath.
                                    If InStr(temp, "%") Then
                                        ReplaceAll(temp, "%app%\", EngineConfig.BaseProgramFolder)
                                        ReplaceAll(temp, "%home%\", rootpath)
                                    End If
                                    SourceData.References.Add(temp)
                            End Select
                        ' All remaining node types are read past and ignored.
                        Case XmlNodeType.CDATA
                        Case XmlNodeType.EntityReference
                        Case XmlNodeType.Entity
                        Case XmlNodeType.ProcessingInstruction
                        Case XmlNodeType.Comment
                        Case XmlNodeType.Document
                        Case XmlNodeType.DocumentType
                        Case XmlNodeType.DocumentFragment
                        Case XmlNodeType.Notation
                        Case XmlNodeType.Whitespace
                        Case XmlNodeType.SignificantWhitespace
                        Case XmlNodeType.EndElement
                    End Select
                End While
            End Using
        Catch ex As XmlSchemaException
            ' Parse and validation failures are reported at high priority with the line number.
            ' SourceData keeps whatever was read before the error.
            Notify("PluginServices: XMLReadPluginData: XMLSchemaException: " & Err().Number & ": " & ex.Message & vbNewLine & " Line: " & ex.LineNumber & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.PriorityHigh)
        Catch ex As XmlException
            Notify("PluginServices: XMLReadPluginData: XML.Exception: " & Err().Number & ": " & ex.Message & vbNewLine & " Line: " & ex.LineNumber & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.PriorityHigh)
        Catch ex As Exception
            Notify("PluginServices: XMLReadPluginData: " & Err().Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace, Priority.PriorityHigh)
        Finally

        End Try
        '
    End Sub

    ''' <summary>
    ''' Loads every *.dll at the top level of strPath and gathers its classes that implement
    ''' strInterface. Returns Nothing when none are found.
    ''' </summary>
    Public Function FindPlugins(ByVal strPath As String, ByVal strInterface As String) As AvailablePlugin()
        ' ==============================================
        '       Description:    Find plugins in the specified folder
        '           NOTE: All plugins in a directory must implement the same interface
        '       Parameters     -
        '       Returns        -
        ' ==============================================
        Dim astrList() As String
        Dim I As Integer
        Dim objDLL As System.Reflection.Assembly
        Dim aAvailPlugins As New ArrayList
        Dim plugins() As AvailablePlugin
        Try
            ' Get *.dll file name strings
            astrList = System.IO.Directory.GetFileSystemEntries(strPath, "*.dll")
            ' Extract a System.Reflection.Assembly object for each DLL
            For I = 0 To astrList.Length - 1
                Try
                    ' A file that is not a .NET assembly throws here. It is reported and skipped,
                    ' and the loop continues with the next file.
                    objDLL = System.Reflection.Assembly.LoadFrom(astrList(I))
                    Call ExamineAssembly(objDLL, strInterface, aAvailPlugins)
                Catch ex As Exception
                    Notify("Error loading '" & astrList(I) & "'.")
                    Notify("  Not loaded.", Priority.PriorityLow)
                    Notify("PluginServices: FindPlugins: " & Err().Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
                End Try
            Next I
        Catch ex As Exception
            Notify("PluginServices: FindPlugins: " & Err().Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
        End Try
        ' Return array of plugins found
        ReDim plugins(aAvailPlugins.Count - 1)
        If aAvailPlugins.Count = 0 Then
            Return Nothing
        Else
            aAvailPlugins.CopyTo(plugins)
            Return plugins
        End If
    End Function

    ''' <summary>
    ''' Appends to the caller's list an AvailablePlugin for each public, non-abstract type that
    ''' implements strInterface. Nothing is returned.
    ''' </summary>
    Public Sub ExamineAssembly(ByVal objDLL As System.Reflection.Assembly, ByVal strInterface As String, ByVal Plugins As ArrayList)
        ' ==============================================
        '       Description:    Determine available classes that implement the
        '                       specific interface.
        '       Parameters     -
        '       Returns        -
        ' ==============================================
        Dim objType As System.Type
        Dim objTypes() As System.Type
        Dim I As Integer
        Dim objInterface As System.Type
        Dim Info As AvailablePlugin

        Try
            ' If any type in the assembly fails to load, GetTypes throws before the loop starts,
            ' so the whole assembly contributes nothing.
            objTypes = objDLL.GetTypes()
            ' Check out the types in the DLL
            For I = 0 To objTypes.Length - 1
                objType = objTypes(I)
                ' Is it a public, non-abstract type?
                If objType.IsPublic AndAlso (objType.Attributes And TypeAttributes.Abstract) <> TypeAttributes.Abstract Then
                    ' Implements our interface?
                    objInterface = objType.GetInterface(strInterface, True)
                    If Not objInterface Is Nothing Then
                        ' Add this object to our list of plugins
                        Info = New AvailablePlugin
                        Info.AssemblyPath = objDLL.Location
                        Info.ClassName = objType.FullName
                        Dim strings() As String = Split(objDLL.FullName, ",")
                        For Each st As String In strings
                            If st.Trim.ToLower.StartsWith("version=") Then
                                Dim Sub1Strings() As String = Split(st, "=")
                                Info.Version = Sub1Strings(1).Trim
                            End If
                        Next
                        Plugins.Add(Info)
                    End If
                End If
            Next I
        Catch e As ReflectionTypeLoadException
            Notify("PluginServices: ExamineAssembly Exception: " & Err().Number & ": " & e.Message & vbNewLine & "Stack Trace: " & vbNewLine & e.StackTrace)
        Catch ex As Exception
            Notify("PluginServices: ExamineAssembly Exception: " & Err().Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an object from a plugin record. An empty AssemblyPath means the class is looked up
    ''' among the compiled source plugins; otherwise the DLL is loaded from disk. Any failure gives
    ''' Nothing.
    ''' </summary>
    Public Function CreateInstance(ByVal Plugin As AvailablePlugin) As Object
        ' ==============================================
        '       Description:    Create an object of the specified plugin class
        '       Parameters     -
        '       Returns        -
        ' ==============================================
        Dim objDLL As System.Reflection.Assembly
        Dim objType As System.Type
        Dim objPlugin As Object = Nothing
        Dim objAppDomain As AppDomain = Nothing
        Try
            ' Load the DLL
            If Plugin.AssemblyPath = "" Then
                ' In VB a Nothing string equals "", so a record whose path was never set also
                ' takes this branch. Each FindVirtualAssembly call scans the whole registry.
                If FindVirtualAssembly(Plugin.ClassName) IsNot Nothing Then
                    objDLL = FindVirtualAssembly(Plugin.ClassName)
                Else
                    Return Nothing
                End If
                ' Failures creating the instance are reported, and objPlugin stays Nothing.
                Try
                    objType = objDLL.GetType(Plugin.ClassName)
                    ' Activator.CreateInstance needs a public parameterless constructor. If
                    ' GetType found no such class, the call throws and the error is reported here.
                    objPlugin = Activator.CreateInstance(objType)
                Catch exx As Exception
                    Notify("PluginServices: CreateInstance Exception: " & exx.Message & vbNewLine & "Stack Trace: " & vbNewLine & exx.StackTrace)
                Finally

                End Try
            Else
                objDLL = System.Reflection.Assembly.LoadFrom(Plugin.AssemblyPath)
                ' Assembly.CreateInstance returns Nothing when the class is not in the assembly,
                ' rather than throwing.
                objPlugin = objDLL.CreateInstance(Plugin.ClassName)
            End If
        Catch ex As Exception
            Return Nothing
        Finally
        End Try
        Return objPlugin
    End Function

    ''' <summary>
    ''' Reuses a registered compiled assembly when its output file still exists and defines the
    ''' class. Otherwise it rebuilds from PluginPath, which must end with a separator because
    ''' "compile.xml" is appended directly.
    ''' </summary>
    Public Function GetVirtualPlugin(ByVal p As PluginReference) As Object
        ' ==============================================
        '       Description:    Create an object of the specified plugin class
        '       Parameters     -
        '       Returns        -
        ' ==============================================
        Dim objPlugin As Object = Nothing
        Dim plug As AvailablePlugin = p.PluginClassInfo

        If FileExists(plug.AssemblyPath) AndAlso FindVirtualAssembly(plug.ClassName) IsNot Nothing Then
            Return CreateInstance(plug)
        End If

        Dim objDLL As System.Reflection.Assembly = CompileSourcePlugin(p.PluginPath, p.PluginPath & "compile.xml")
        ' Registers the new build before the Nothing check; AddVirtualPlugin itself ignores
        ' Nothing.
        AddVirtualPlugin(objDLL, p.PluginPath)
        If objDLL Is Nothing Then Return Nothing

        Try
            ' Pointing the record at the compiled file sends CreateInstance down its
            ' load-from-disk branch.
            plug.AssemblyPath = objDLL.Location
            objPlugin = CreateInstance(plug)
        Catch e As ReflectionTypeLoadException
            Notify("Plugin: " & plug.AssemblyPath)
            Notify("PluginServices: GetVirtualPlugin Exception: " & Err().Number & ": " & e.Message & vbNewLine & "Stack Trace: " & vbNewLine & e.StackTrace)
        Catch ex As Exception
            Notify("PluginServices: GetVirtualPlugin Exception: " & Err().Number & ": " & ex.Message & vbNewLine & "Stack Trace: " & vbNewLine & ex.StackTrace)
        End Try

        Return objPlugin
    End Function

    ''' <summary>
    ''' Registers a compiled assembly under its simple name, replacing any earlier build with the
    ''' same name. This lets a rebuild succeed where a plain Add would throw.
    ''' </summary>
    Private Sub AddVirtualPlugin(ByVal objDLL As Assembly, ByVal strPath As String)
        If objDLL Is Nothing Then Exit Sub
        Dim NewPlugin As New VirtualPlugin
        NewPlugin.CompiledAssembly = objDLL
        NewPlugin.SourcePath = strPath
        NewPlugin.FullName = objDLL.FullName
        Dim arrSplit() As String = Split(NewPlugin.FullName, ",")
        NewPlugin.FullName = arrSplit(0)
        If VirtualPlugins.Contains(NewPlugin.FullName) Then
            VirtualPlugins.Remove(NewPlugin.FullName)
        End If
        VirtualPlugins.Add(NewPlugin, NewPlugin.FullName)
    End Sub

    ''' <summary>
    ''' Returns the first registered assembly that defines ClassName, matched by full type name, or
    ''' Nothing. Entries without an assembly are skipped.
    ''' </summary>
    Private Function FindVirtualAssembly(ByVal ClassName As String) As Assembly
        For Each vp As VirtualPlugin In VirtualPlugins
            If vp.CompiledAssembly IsNot Nothing AndAlso vp.CompiledAssembly.GetType(ClassName) IsNot Nothing Then Return vp.CompiledAssembly
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Only drops the reference held by the plugin entry; the plugin's assembly stays loaded.
    ''' </summary>
    Public Sub DisablePlugin(ByVal p As PluginReference)
        If p.PlugInObject Is Nothing Then Exit Sub
        p.PlugInObject = Nothing
    End Sub

    Public Sub ReloadPlugin(ByVal p As PluginReference)
        Dim obj As Object = Nothing
        DisablePlugin(p)
        If p.IsVirtual Then
            Try
                obj = GetVirtualPlugin(p)
                ' Option Strict Off allows this implicit conversion. An object that does not
                ' implement IBasicPlugin throws here and is reported as a bad plugin, while
                ' Nothing passes through and leaves the plugin unloaded.
                Dim plugInterface As GCA5.Interfaces.IBasicPlugin = obj
                p.PlugInObject = plugInterface
            Catch ex As Exception
                Notify("Bad plugin, not loaded.")
            End Try
        Else
            Try
                ' Same conversion rule as the virtual branch, for a plugin loaded from its DLL
                ' path.
                Dim plugInterface As GCA5.Interfaces.IBasicPlugin = CreateInstance(p.PluginClassInfo)
                p.PlugInObject = plugInterface
            Catch ex As Exception
                Notify("Bad plugin, not loaded.")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Gathers IBasicPlugin implementations from every assembly already loaded in the current
    ''' application domain. Returns Nothing when there are none.
    ''' </summary>
    Public Function GetBuiltInPluginsFromGCA5() As AvailablePlugin()
        Dim aAvailPlugins As New ArrayList
        Dim plugins() As AvailablePlugin
        Dim strName As String
        strName = GetType(ConfigUI).Assembly.FullName
        Assembly.ReflectionOnlyLoad(strName)
        For Each a As Assembly In AppDomain.CurrentDomain.GetAssemblies
            ' ExamineAssembly catches its own errors, so one assembly that fails does not stop the
            ' scan.
            ExamineAssembly(a, "GCA5.Interfaces.IBasicPlugin", aAvailPlugins)
        Next
        ' Return array of plugins found
        ReDim plugins(aAvailPlugins.Count - 1)
        If aAvailPlugins.Count = 0 Then
            Return Nothing
        Else
            aAvailPlugins.CopyTo(plugins)
            Return plugins
        End If
    End Function

    ''' <summary>
    ''' Always loads from Plugin.AssemblyPath. An empty path or a missing class gives Nothing.
    ''' </summary>
    Public Function CreateBuiltInInstance(ByVal Plugin As AvailablePlugin) As Object
        ' ==============================================
        '       Description:    Create an object of the specified plugin class
        '       Parameters     -
        '       Returns        -
        ' ==============================================
        Dim objDLL As System.Reflection.Assembly
        Dim objPlugin As Object = Nothing
        Dim objAppDomain As AppDomain = Nothing
        Try
            objDLL = System.Reflection.Assembly.LoadFrom(Plugin.AssemblyPath)
            objPlugin = objDLL.CreateInstance(Plugin.ClassName)
        Catch ex As Exception
            Return Nothing
        End Try
        Return objPlugin
    End Function

    ''' <summary>
    ''' Record describing one discovered plugin class: the file it came from, its full type name,
    ''' and the version text taken from the assembly name. An empty AssemblyPath tells
    ''' CreateInstance to look in VirtualPlugins.
    ''' </summary>
    Public Class AvailablePlugin
        ' ==============================================
        '       Class for information about available plugins
        ' ==============================================
        Dim _AssemblyPath As String
        Dim _ClassName As String
        Dim _Version As String
        Property AssemblyPath() As String
            Get
                Return _AssemblyPath
            End Get
            Set(ByVal value As String)
                _AssemblyPath = value
            End Set
        End Property
        Property ClassName() As String
            Get
                Return _ClassName
            End Get
            Set(ByVal value As String)
                _ClassName = value
            End Set
        End Property
        Property Version() As String
            Get
                Return _Version
            End Get
            Set(ByVal value As String)
                _Version = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Registry entry for a compiled source plugin. FullName holds only the simple assembly name,
    ''' which is also its key in VirtualPlugins.
    ''' </summary>
    Public Class VirtualPlugin
        ' ==============================================
        '       Class for information about available virtual plugins
        ' ==============================================
        Dim _FullName As String
        Dim _SourcePath As String
        Dim _CompiledAssembly As Assembly
        Property FullName() As String
            Get
                Return _FullName
            End Get
            Set(ByVal value As String)
                _FullName = value
            End Set
        End Property
        Property SourcePath() As String
            Get
                Return _SourcePath
            End Get
            Set(ByVal value As String)
                _SourcePath = value
            End Set
        End Property
        Property CompiledAssembly() As Assembly
            Get
                Return _CompiledAssembly
            End Get
            Set(ByVal value As Assembly)
                _CompiledAssembly = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Build settings parsed from compile.xml. The defaults apply to any setting the file does not
    ''' provide.
    ''' </summary>
    Public Class CompileablePluginData
        ' ==============================================
        '       Class for the compile settings of a source plugin
        ' ==============================================
        Property Language As String = "VB"
        Property Output As String = "compiledoutput.dll"
        ''' <summary>
        ''' Source file names relative to the plugin folder, kept in file order.
        ''' </summary>
        Public SourceFiles As New Collection
        ''' <summary>
        ''' Assembly references after token substitution, passed to the compiler unchanged.
        ''' </summary>
        Public References As New Collection
    End Class

End Module
