' Stand-in for Microsoft.JScript, the JScript .NET compiler, which Mono does not have and no registry
' serves. Its compiler builds each class of a "package P { class C { function F(a : T) : R { ... } } }"
' source in memory as the type P.C; each function F becomes a public method that runs F's body as
' JavaScript with Jint and returns the result (as text when F is declared ": String").
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Text.RegularExpressions
Imports Jint

Namespace Microsoft.JScript

    Public Class JScriptCodeProvider
        Inherits CodeDomProvider

        Public Overrides Function CreateCompiler() As ICodeCompiler
            Return New JScriptCompiler()
        End Function

        Public Overrides Function CreateGenerator() As ICodeGenerator
            ' Throws, whereas the JScript provider returns a code generator.
            Throw New NotSupportedException()
        End Function
    End Class

    Public Class JScriptCompiler
        Implements ICodeCompiler

        Public Function CompileAssemblyFromSource(ByVal options As CompilerParameters, ByVal source As String) As CompilerResults Implements ICodeCompiler.CompileAssemblyFromSource
            Dim results As New CompilerResults(options.TempFiles)
            ' The assembly exists only in memory. OutputAssembly, references and the other
            ' CompilerParameters are not read, unlike the JScript compiler, which honours them.
            Dim assembly As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("JScript" & Guid.NewGuid().ToString("N")), AssemblyBuilderAccess.Run)
            Dim module1 As ModuleBuilder = assembly.DefineDynamicModule("JScript")
            Dim package As Match = Regex.Match(source, "package\s+([\w.]+)")
            Dim cls As Match = Regex.Match(source, "class\s+(\w+)\s*\{")
            While cls.Success
                Dim type As TypeBuilder = module1.DefineType(If(package.Success, package.Groups(1).Value & ".", "") & cls.Groups(1).Value, TypeAttributes.Public)
                type.DefineDefaultConstructor(MethodAttributes.Public)
                Dim classEnd As Integer = BlockEnd(source, cls.Index + cls.Length - 1)
                Dim fn As Match = New Regex("function\s+(\w+)\s*\(([^)]*)\)\s*(?::\s*([\w.]+))?\s*\{").Match(source, cls.Index, classEnd - cls.Index)
                While fn.Success
                    Dim bodyEnd As Integer = BlockEnd(source, fn.Index + fn.Length - 1)
                    Dim params As String() = Regex.Split(fn.Groups(2).Value.Trim(), "\s*,\s*")
                    If params(0) = "" Then params = New String() {}
                    Dim script As String = "function " & fn.Groups(1).Value & "(" & Regex.Replace(fn.Groups(2).Value, ":\s*[\w.]+", "") & ")" & source.Substring(fn.Index + fn.Length - 1, bodyEnd - fn.Index - fn.Length + 2)
                    Try
                        ' Jint only defines the function here. The errors reported are those it
                        ' raises while doing so, each with code JS1002, and none come from
                        ' JScript's type checking.
                        Call New Engine().Execute(script)
                    Catch ex As Exception
                        results.Errors.Add(New CompilerError("", source.Substring(0, fn.Index).Split(ChrW(10)).Length, 1, "JS1002", ex.Message))
                    End Try
                    ' Declared types other than String become Object, unlike JScript .NET, which
                    ' gives the method the declared types.
                    DefineFunction(type, fn.Groups(1).Value, script, Array.ConvertAll(params, Function(p) JScriptType(p.Split(":"c).ElementAtOrDefault(1))), JScriptType(fn.Groups(3).Value))
                    fn = fn.NextMatch()
                    While fn.Success AndAlso fn.Index < bodyEnd
                        fn = fn.NextMatch()
                    End While
                End While
                type.CreateType()
                cls = cls.NextMatch()
            End While
            If results.Errors.Count = 0 Then results.CompiledAssembly = assembly
            Return results
        End Function

        ''' <summary>Runs a compiled function: the script defines it, then it is called with args.</summary>
        Public Shared Function Run(ByVal script As String, ByVal name As String, ByVal args As Object(), ByVal asText As Boolean) As Object
            Dim value As Native.JsValue = New Engine().Execute(script).Invoke(name, args)
            Return If(asText, CObj(value.ToString()), value.ToObject())
        End Function

        Private Shared Function JScriptType(ByVal name As String) As Type
            Return If(name IsNot Nothing AndAlso name.Trim() = "String", GetType(String), GetType(Object))
        End Function

        ''' <summary>The index of the brace that closes the one at open.</summary>
        Private Shared Function BlockEnd(ByVal source As String, ByVal open As Integer) As Integer
            Dim depth As Integer = 0
            For i As Integer = open To source.Length - 1
                If source(i) = "{"c Then depth += 1
                If source(i) = "}"c Then depth -= 1
                If depth = 0 Then Return i
            Next
            Return source.Length - 1
        End Function

        Private Shared Sub DefineFunction(ByVal type As TypeBuilder, ByVal name As String, ByVal script As String, ByVal params As Type(), ByVal result As Type)
            Dim il As ILGenerator = type.DefineMethod(name, MethodAttributes.Public, result, params).GetILGenerator()
            il.Emit(OpCodes.Ldstr, script)
            il.Emit(OpCodes.Ldstr, name)
            il.Emit(OpCodes.Ldc_I4, params.Length)
            il.Emit(OpCodes.Newarr, GetType(Object))
            For i As Integer = 0 To params.Length - 1
                il.Emit(OpCodes.Dup)
                il.Emit(OpCodes.Ldc_I4, i)
                il.Emit(OpCodes.Ldarg, CShort(i + 1))
                il.Emit(OpCodes.Stelem_Ref)
            Next
            il.Emit(OpCodes.Ldc_I4, If(result Is GetType(String), 1, 0))
            il.Emit(OpCodes.Call, GetType(JScriptCompiler).GetMethod("Run"))
            If result Is GetType(String) Then il.Emit(OpCodes.Castclass, GetType(String))
            il.Emit(OpCodes.Ret)
        End Sub

        ''' <summary>
        ''' Throws NotSupportedException, whereas the JScript compiler compiles CodeDOM trees.
        ''' </summary>
        Public Function CompileAssemblyFromDom(ByVal options As CompilerParameters, ByVal compilationUnit As CodeCompileUnit) As CompilerResults Implements ICodeCompiler.CompileAssemblyFromDom
            Throw New NotSupportedException()
        End Function

        Public Function CompileAssemblyFromDomBatch(ByVal options As CompilerParameters, ByVal compilationUnits As CodeCompileUnit()) As CompilerResults Implements ICodeCompiler.CompileAssemblyFromDomBatch
            Throw New NotSupportedException()
        End Function

        ''' <summary>
        ''' Throws NotSupportedException, whereas the JScript compiler compiles source files.
        ''' </summary>
        Public Function CompileAssemblyFromFile(ByVal options As CompilerParameters, ByVal fileName As String) As CompilerResults Implements ICodeCompiler.CompileAssemblyFromFile
            Throw New NotSupportedException()
        End Function

        Public Function CompileAssemblyFromFileBatch(ByVal options As CompilerParameters, ByVal fileNames As String()) As CompilerResults Implements ICodeCompiler.CompileAssemblyFromFileBatch
            Throw New NotSupportedException()
        End Function

        ''' <summary>
        ''' Throws NotSupportedException, whereas the JScript compiler compiles a batch of sources.
        ''' </summary>
        Public Function CompileAssemblyFromSourceBatch(ByVal options As CompilerParameters, ByVal sources As String()) As CompilerResults Implements ICodeCompiler.CompileAssemblyFromSourceBatch
            Throw New NotSupportedException()
        End Function
    End Class

End Namespace
