' Turns user script text into a compiled assembly and then drives the resulting object by
' reflection. CompileCode pastes Code into an embedded template and rewrites field shorthands. The
' Compile overloads build it with the VB CodeDom provider and create an instance of the type
' "Forms". RunFunction, GetProperty and SetProperty then call members on that instance, and the
' typed properties are thin wrappers over GetProperty and SetProperty. Problems are collected as
' formatted strings in Errors and Warnings, and OnError hands Errors to listeners.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public Class Complier
    Private Settings As New Settings
#Region "Properties"
#Region "Regular Properties"

    ''' <summary>
    ''' Errors and Warnings hold preformatted "Line, Col: Error" strings. Compile clears Errors but
    ''' not Warnings, while GetProperty, SetProperty and RunFunction replace Warnings with a new
    ''' collection, so Warnings only reflects the latest reflection call.
    ''' </summary>
    Public Errors As New Collection
    Public Scripts As New Collection
    Public Namespaces As New Collection
    Public References As New Collection
    Public Warnings As New Collection

    Private myCode As String
    Private myScriptTemplate As String
    Private myForms As Collection
    Private myQuestionForm As Windows.Forms.Panel
    Private myAssembly As System.Reflection.Assembly
    Private myInstance As Object
    Private myErrors As Microsoft.VisualBasic.Collection
    Private myParameter As Collection
    Private myReturnValue As Object
    Private myFields As Collection
    ''' <summary>
    ''' The raw compiler result list from the last Compile call, with unadjusted line numbers,
    ''' unlike the strings in Errors.
    ''' </summary>
    Public CompileErrorsCol As System.CodeDom.Compiler.CompilerErrorCollection
    ''' <summary>
    ''' Set from HasErrors right after compiling and forced True once an instance has been created
    ''' or an assembly has been loaded from disk.
    ''' </summary>
    Public IsCompiled As Boolean = False
#End Region


    ''' <summary>
    ''' Subtracted from compiler line numbers only in the parameterless Compile, so that its
    ''' messages count lines from the start of Code rather than from the start of the generated
    ''' source.
    ''' </summary>
    Private m_NumberOfLineHeaders As Integer = 28
    Private m_CompileCode As String
    Private m_FileName As String = ""

#End Region


    ''' <summary>
    ''' The resource is looked up as "&lt;assembly name&gt;.&lt;filename&gt;". A missing resource
    ''' gives a Nothing stream, which makes the StreamReader constructor throw, so callers see an
    ''' exception rather than an empty string.
    ''' </summary>
    Public Function GetResourceContent(ByVal filename As String) As String
        Dim Assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()

        ' //retrieve resource stream
        Dim resourceStream As Stream = Assembly.GetManifestResourceStream(Assembly.GetName().Name & "." & filename)
        Dim reader As StreamReader = New StreamReader(resourceStream)
        GetResourceContent = reader.ReadToEnd()
        reader.Close()
    End Function
#Region "Properties for VB Code"
    ''' <summary>
    ''' Each of these properties reads or writes the same-named public property on the compiled
    ''' "Forms" instance. Before a compile they return Nothing and only record a warning, so values
    ''' set too early are lost.
    ''' </summary>
    Public Property Inserts() As Collection
        Get
            Return GetProperty("Inserts")
        End Get
        Set(ByVal Value As Collection)
            SetProperty("Inserts", Value)
        End Set
    End Property
    Public Property InsertsWithHeaders() As Collection
        Get
            Return GetProperty("InsertsWithHeaders")
        End Get
        Set(ByVal Value As Collection)
            SetProperty("InsertsWithHeaders", Value)
        End Set
    End Property
    Public Property SQLConnection() As System.Data.SqlClient.SqlConnection
        Get
            Return GetProperty("SQLConnection")
        End Get
        Set(ByVal Value As System.Data.SqlClient.SqlConnection)
            SetProperty("SQLConnection", Value)
        End Set
    End Property
    Public Property XMLData() As System.Xml.XmlDocument
        Get
            Return GetProperty("XMLData")
        End Get
        Set(ByVal Value As System.Xml.XmlDocument)
            SetProperty("XMLData", Value)
        End Set
    End Property

    Public Property MainForm() As Windows.Forms.Form
        Get
            Return GetProperty("MainForm")
        End Get
        Set(ByVal Value As Windows.Forms.Form)
            SetProperty("MainForm", Value)
        End Set
    End Property

    Public Property Forms() As Windows.Forms.Form
        Get
            Return GetProperty("Forms")
        End Get
        Set(ByVal Value As Windows.Forms.Form)
            SetProperty("Forms", Value)
        End Set
    End Property


#End Region
    Public ReadOnly Property NumberOfLineHeaders() As Integer
        Get
            Return m_NumberOfLineHeaders
        End Get
    End Property

    Public Property Code() As String
        Get
            Return myCode
        End Get
        Set(ByVal Value As String)
            myCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilt on every read. The template is loaded again, its "'&lt;Script&gt;" marker is
    ''' replaced by Code, and then the shorthands are rewritten everywhere in the result, including
    ''' the template text. For example, «Total» + fld.Price + parentform.Caption becomes
    ''' Field("Total") + Field("Price") + MainFormField("Caption").
    ''' </summary>
    Public ReadOnly Property CompileCode() As String
        Get
            m_CompileCode = ScriptTemplate.Replace("'<Script>", Code)
            Dim qua As String = Chr(34)
            m_CompileCode = m_CompileCode.Replace("«", "Field(" & qua)
            m_CompileCode = m_CompileCode.Replace("»", qua & ")")

            ' Case-sensitive and with no word boundary, so the pattern also matches where "fld."
            ' ends a longer identifier.
            m_CompileCode = Regex.Replace(m_CompileCode, "fld\.(?<Name>\w+)", "Field(" & qua & "${Name}" & qua & ")")

            ' Case-insensitive, unlike the fld rule above.
            m_CompileCode = Regex.Replace(m_CompileCode, "ParentForm\.(?<Name>\w+)", "MainFormField(" & qua & "${Name}" & qua & ")", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return m_CompileCode
        End Get
    End Property
    ''' <summary>
    ''' Reads the embedded resource on every access, with no caching.
    ''' </summary>
    Public ReadOnly Property ScriptTemplate() As String
        Get
            Return GetResourceContent("CompilerTemplate.vb.txt")
        End Get

    End Property


    ''' <summary>
    ''' Maps to the script object's "Errors" property, which RunFunction and the error paths of
    ''' GetProperty and SetProperty also read.
    ''' </summary>
    Public Property FieldErrors() As Microsoft.VisualBasic.Collection
        Get
            Return GetProperty("Errors")
        End Get
        Set(ByVal Value As Microsoft.VisualBasic.Collection)
            SetProperty("Errors", Value)
        End Set
    End Property
    ''' <summary>
    ''' RunFunction only overwrites this when the invoked method returns something other than
    ''' Nothing, so a Sub call keeps the previous value.
    ''' </summary>
    Public Property ReturnValue() As Object
        Get
            Return myReturnValue
        End Get
        Set(ByVal Value As Object)
            myReturnValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Uses a previously built DLL in place of compiling. It needs a type named "Forms" in that
    ''' file, and a failure leaves the earlier assembly, if any, in place.
    ''' </summary>
    Public Sub LoadAssembly(ByVal fName As String)
        Try
            myAssembly = Reflection.Assembly.LoadFile(fName)
            myInstance = myAssembly.CreateInstance("Forms")
            IsCompiled = True
        Catch ex As Exception
            Me.Errors.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", ex.Message))

        End Try

    End Sub
    ''' <summary>
    ''' Only the assembly reference is dropped. The reflection helpers then report "Script has not
    ''' been compiled", but myInstance is kept.
    ''' </summary>
    Public Sub Dispose()
        myAssembly = Nothing
    End Sub
    ''' <summary>
    ''' Compiles CompileCode with the given output path, and reports line numbers as the compiler
    ''' gives them, without the header offset.
    ''' </summary>
    Public Function Compile(ByVal fName As String) As Boolean


        Try
            Dim myCp As New System.CodeDom.Compiler.CompilerParameters
            myCp.GenerateInMemory = True
            myCp.GenerateExecutable = False
            myCp.IncludeDebugInformation = True
            myCp.TempFiles.KeepFiles = False
            myCp.OutputAssembly = fName
            myCp.TreatWarningsAsErrors = False
            myCp.WarningLevel = 4

            With myCp.ReferencedAssemblies

                .Add("System.dll")
                .Add("System.XML.dll")
                .Add("System.Data.dll")
                .Add("System.Windows.Forms.dll")
                .Add("System.Drawing.dll")
                .Add("Microsoft.VisualBasic.dll")
                .Add("System.Web.Services.dll")
                .Add(Application.StartupPath & "\Janus.Windows.UI.v3.dll")
                .Add(Application.StartupPath & "\Janus.Windows.Common.v3.dll")
                .Add(Application.StartupPath & "\Janus.Data.v3.dll")
                .Add(Application.StartupPath & "\Janus.Windows.GridEx.v3.dll")
                .Add(Application.StartupPath & "\SytaZo.SystemFramework.dll")
                .Add(Application.StartupPath & "\SytaZo.Controls.dll")

            End With
            Dim ic As System.CodeDom.Compiler.ICodeCompiler
            Dim cr As System.CodeDom.Compiler.CompilerResults
            Dim cpd As System.CodeDom.Compiler.CodeDomProvider
            Try
                cpd = New Microsoft.VisualBasic.VBCodeProvider
                ic = cpd.CreateCompiler
                ' Any exception rethrown from here lands in the outer Catch, which files it under
                ' Warnings rather than Errors.
                cr = ic.CompileAssemblyFromSource(myCp, Me.CompileCode)
                IsCompiled = Not cr.Errors.HasErrors
            Catch ex As Exception
                Throw ex
            End Try

            Me.CompileErrorsCol = cr.Errors
            ' Only errors are cleared, so warnings and success messages from earlier compiles
            ' remain in Warnings.
            Me.Errors.Clear()

            Dim err As System.CodeDom.Compiler.CompilerError
            For Each err In cr.Errors

                'add errors to errors collection

                If Not err.IsWarning Then
                    Me.Errors.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", err.Line, err.Column, err.ErrorNumber, err.ErrorText))
                Else
                    Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", err.Line, err.Column, err.ErrorNumber, err.ErrorText))

                End If

            Next

            ' Compiler warnings alone do not block success. The instance is created only when no
            ' error entries exist.
            If Me.Errors.Count = 0 Then
                myAssembly = cr.CompiledAssembly
                myInstance = myAssembly.CreateInstance("Forms")
                IsCompiled = True
                Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", "Success - Script has been Compiled :)"))
                Return True
            End If
            ' The event passes Errors, even though exception text from the outer Catch goes to
            ' Warnings.
            RaiseEvent OnError(Me.Errors)
            Return False
        Catch ex As Exception
            Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", ex.Message))
            RaiseEvent OnError(Me.Errors)
            Return False
        End Try

    End Function

    Public Function Compile() As Boolean


        Try

            Dim myCp As New System.CodeDom.Compiler.CompilerParameters
            myCp.GenerateInMemory = False
            myCp.GenerateExecutable = False
            myCp.IncludeDebugInformation = True
            myCp.TempFiles.KeepFiles = True
            Dim Filename As String = System.IO.Path.GetRandomFileName & ".dll"
            Dim fp As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath).ToString & "\Temp"
            If Not System.IO.Directory.Exists(fp) Then
                System.IO.Directory.CreateDirectory(fp)
            End If

            myCp.OutputAssembly = fp & "\" & Filename
            myCp.TreatWarningsAsErrors = False
            myCp.WarningLevel = 4

            With myCp.ReferencedAssemblies

                .Add("System.dll")
                .Add("System.XML.dll")
                .Add("System.Data.dll")
                .Add("System.Windows.Forms.dll")
                .Add("System.Drawing.dll")
                .Add("Microsoft.VisualBasic.dll")
                .Add("System.Web.Services.dll")
                .Add(Application.StartupPath & "\Janus.Data.v3.dll")
                .Add(Application.StartupPath & "\Janus.Windows.GridEx.v3.dll")
                .Add(Application.StartupPath & "\Janus.Windows.UI.v3.dll")
                .Add(Application.StartupPath & "\Janus.Windows.Common.v3.dll")

                .Add(Application.StartupPath & "\SytaZo.SystemFramework.dll")
                .Add(Application.StartupPath & "\SytaZo.Controls.dll")

            End With
            Dim ic As System.CodeDom.Compiler.ICodeCompiler
            Dim cr As System.CodeDom.Compiler.CompilerResults
            Dim cpd As System.CodeDom.Compiler.CodeDomProvider
            Try
                cpd = New Microsoft.VisualBasic.VBCodeProvider
                ic = cpd.CreateCompiler
                cr = ic.CompileAssemblyFromSource(myCp, Me.CompileCode)
                IsCompiled = Not cr.Errors.HasErrors
                ' KeepFiles is True, so intermediate files stay until this explicit delete. It
                ' runs only when compilation returned without throwing.
                myCp.TempFiles.Delete()
            Catch ex As Exception
                Throw ex
            End Try

            Me.CompileErrorsCol = cr.Errors
            Me.Errors.Clear()

            Dim err As System.CodeDom.Compiler.CompilerError
            For Each err In cr.Errors

                'add errors to errors collection

                If Not err.IsWarning Then
                    Me.Errors.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", err.Line - NumberOfLineHeaders, err.Column, err.ErrorNumber, err.ErrorText))
                Else
                    Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", err.Line - NumberOfLineHeaders, err.Column, err.ErrorNumber, err.ErrorText))

                End If

            Next

            If Me.Errors.Count = 0 Then
                myAssembly = cr.CompiledAssembly
                myInstance = myAssembly.CreateInstance("Forms")
                IsCompiled = True
                Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", "Success - Script has been Compiled :)"))
                Return True
            End If
            RaiseEvent OnError(Me.Errors)
            Return False
        Catch ex As Exception
            Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", ex.Message))
            RaiseEvent OnError(Me.Errors)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Compiles the given code verbatim, with no template or shorthand rewriting and no debug info.
    ''' It still expects a "Forms" type for the instance.
    ''' </summary>
    Public Function Compile(ByVal fName As String, ByVal code As String) As Boolean


        Try
            Dim myCp As New System.CodeDom.Compiler.CompilerParameters
            myCp.GenerateExecutable = False
            myCp.IncludeDebugInformation = False
            myCp.TempFiles.KeepFiles = False
            myCp.OutputAssembly = fName
            myCp.TreatWarningsAsErrors = False
            myCp.WarningLevel = 4

            With myCp.ReferencedAssemblies
                .Add("System.dll")
                .Add("System.XML.dll")
                .Add("System.Data.dll")
                .Add("System.Windows.Forms.dll")
                .Add("System.Drawing.dll")
                .Add("Microsoft.VisualBasic.dll")
                .Add("System.Web.Services.dll")
                .Add(Application.StartupPath & "\Janus.Windows.UI.v3.dll")
                .Add(Application.StartupPath & "\Janus.Windows.Common.v3.dll")
                .Add(Application.StartupPath & "\Janus.Data.v3.dll")
                .Add(Application.StartupPath & "\Janus.Windows.GridEx.v3.dll")
                .Add(Application.StartupPath & "\SytaZo.SystemFramework.dll")
                .Add(Application.StartupPath & "\SytaZo.Controls.dll")

            End With
            Dim ic As System.CodeDom.Compiler.ICodeCompiler
            Dim cr As System.CodeDom.Compiler.CompilerResults
            Dim cpd As System.CodeDom.Compiler.CodeDomProvider
            Try
                cpd = New Microsoft.VisualBasic.VBCodeProvider
                ic = cpd.CreateCompiler
                cr = ic.CompileAssemblyFromSource(myCp, code)
                IsCompiled = Not cr.Errors.HasErrors
            Catch ex As Exception
                Throw ex
            End Try

            Me.CompileErrorsCol = cr.Errors
            Me.Errors.Clear()

            Dim err As System.CodeDom.Compiler.CompilerError
            For Each err In cr.Errors

                'add errors to errors collection

                If Not err.IsWarning Then
                    Me.Errors.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", err.Line, err.Column, err.ErrorNumber, err.ErrorText))
                Else
                    Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", err.Line, err.Column, err.ErrorNumber, err.ErrorText))

                End If

            Next

            If Me.Errors.Count = 0 Then
                myAssembly = cr.CompiledAssembly
                myInstance = myAssembly.CreateInstance("Forms")
                IsCompiled = True
                Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", "Success - Script has been Compiled :)"))
                Return True
            End If
            RaiseEvent OnError(Me.Errors)
            Return False
        Catch ex As Exception
            Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", ex.Message))
            RaiseEvent OnError(Me.Errors)
            Return False
        End Try

    End Function
    Public Property Filename() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal Value As String)
            m_FileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Clears the script's own Errors first, then invokes a public instance method by name with no
    ''' arguments.
    ''' </summary>
    Public Sub RunFunction(ByVal FunctionName As String)
        Dim res As Object
        ' SetProperty also resets Warnings and, before a compile, records a warning. The next line
        ' resets Warnings again, so only the later warning survives.
        SetProperty("Errors", New Collection)
        Warnings = New Collection
        If myAssembly Is Nothing Then
            Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", "Script has not been compiled"))
            RaiseEvent OnError(Me.Errors)

        Else
            Try
                Dim myType As Type = myAssembly.GetType("Forms")
                ' A name with no matching method is skipped silently, leaving res as Nothing and
                ' ReturnValue unchanged.
                If Not myType.GetMethod(FunctionName) Is Nothing Then
                    res = myType.InvokeMember(FunctionName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.InvokeMethod, Nothing, myInstance, Nothing)

                End If
                If Not res Is Nothing Then
                    ReturnValue = res
                End If


            Catch ex As Exception
                ' Errors now refers to the collection held by the script object, so the item added
                ' below goes into the script's list.
                Errors = GetProperty("Errors")
                ' Reflection wraps an exception thrown inside the script, so the inner exception
                ' is reported when present. Otherwise the reflection error itself is reported.
                Dim item As String = "Error in " & FunctionName & System.Environment.NewLine & If(ex.InnerException, ex).ToString

                Errors.Add(item)
                ' Every entry in the script's list is copied to Warnings, including entries from
                ' earlier calls that were never cleared.
                For Each sItem As String In Errors
                    Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", "Error in " & FunctionName & " :" & sItem))
                Next

                RaiseEvent OnError(Me.Errors)

            End Try
        End If


    End Sub
    ''' <summary>
    ''' Returns Nothing when nothing is compiled and also after a caught failure, so callers cannot
    ''' tell a failure from a property whose value is Nothing.
    ''' </summary>
    Public Function GetProperty(ByVal PropertyName As String) As Object
        Warnings = New Collection
        If myAssembly Is Nothing Then
            Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", "Script has not been compiled"))
            RaiseEvent OnError(Me.Errors)
        Else

            Try
                Dim myType As Type = myAssembly.GetType("Forms")

                Return myType.InvokeMember(PropertyName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.GetProperty, Nothing, myInstance, Nothing)


            Catch ex As Exception
                ' The generic wrapper text reflection uses when the property itself threw is not
                ' recorded. Any other message is added to the current Errors.
                If Not ex.Message = "Exception has been thrown by the target of an invocation." Then Errors.Add(ex.Message)
                ' A script whose Errors cannot be read leaves this class's own list in use.
                If PropertyName = "Errors" Then Return Errors
                ' Swaps in the script's own Errors list through a recursive call. The "Errors"
                ' check above stops this from recursing when that property itself fails.
                Errors = GetProperty("Errors")
                For Each sItem As String In Errors
                    Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", "Error in " & PropertyName & " :" & sItem))
                Next
                RaiseEvent OnError(Me.Errors)

            End Try
        End If

    End Function
    ''' <summary>
    ''' Passes PropertyArgs as the single setter argument. The failure handling mirrors GetProperty,
    ''' including replacing Errors with the script's list.
    ''' </summary>
    Public Sub SetProperty(ByVal PropertyName As String, ByVal PropertyArgs As Object)
        Warnings = New Collection
        If myAssembly Is Nothing Then
            Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", "Script has not been compiled"))
            RaiseEvent OnError(Me.Errors)
        Else
            Try
                Dim myType As Type = myAssembly.GetType("Forms")
                myType.InvokeMember(PropertyName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.SetProperty, Nothing, myInstance, New Object() {PropertyArgs})

            Catch ex As Exception
                If Not ex.Message = "Exception has been thrown by the target of an invocation." Then Errors.Add(ex.Message)
                Errors = GetProperty("Errors")
                For Each sItem As String In Errors
                    Me.Warnings.Add(String.Format("Line {0}, Col {1}: Error {2} - {3}", "", "", "", "Error in " & PropertyName & " :" & sItem))
                Next
                RaiseEvent OnError(Me.Errors)

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Raised with the current Errors collection, which may be this class's list or the script's
    ''' list, depending on which path last assigned Errors.
    ''' </summary>
    Public Event OnError(ByVal Errors As Collection)

End Class
