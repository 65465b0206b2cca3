Imports System
Imports System.Reflection
Imports System.CodeDom.Compiler
Imports Microsoft.JScript

Public Class Evaluator
    Private Shared _evaluator As Object = Nothing
    Private Shared _evaluatorType As Type = Nothing
    Private Shared ReadOnly _jscriptSource As String = "package Evaluator" + vbCr + vbLf + _
      " {" + vbCr + vbLf + " class Evaluator" + vbCr + vbLf + " {" + vbCr + vbLf + _
      " public function Eval(expr : String) : String " + vbCr + vbLf + " { " + vbCr + vbLf + _
      " return eval(expr); " + vbCr + vbLf + " }" + vbCr + vbLf + " }" + vbCr + vbLf + " }"

    ''' <summary>
    ''' The JScript source is compiled in memory once, on first use of the class, and the class is
    ''' looked up by its package-qualified name "Evaluator.Evaluator". A single instance is kept and
    ''' shared by every call below.
    ''' </summary>
    Shared Sub New()
        Dim ic As ICodeCompiler = (New JScriptCodeProvider()).CreateCompiler()
        Dim cp As New CompilerParameters()
        cp.GenerateInMemory = True
        Dim cr As CompilerResults = ic.CompileAssemblyFromSource(cp, _jscriptSource)
        _evaluatorType = cr.CompiledAssembly.GetType("Evaluator.Evaluator")
        _evaluator = Activator.CreateInstance(_evaluatorType)
    End Sub

    ''' <summary>
    ''' The result is parsed from its printed text with the current culture. For example, "2+3"
    ''' evaluates to 5, prints as "5", and parses back to 5.
    ''' </summary>
    Public Shared Function EvalToInteger(ByVal statement As String) As Integer
        Dim returnValue As String = EvalToString(statement)

        Return Integer.Parse(returnValue)
    End Function

    ''' <summary>
    ''' Any exception, from evaluating or from converting, yields False. So an invalid expression
    ''' gives the same result as a false one.
    ''' </summary>
    Public Shared Function EvalToBoolean(ByVal statement As String) As Boolean
        Dim returnValue As Boolean = False
        Try
            returnValue = CType(EvalToObject(statement), Boolean)
        Catch ex As Exception
            returnValue = False
        End Try

        Return returnValue
    End Function

    Public Shared Function EvalToDouble(ByVal statement As String) As Double
        Dim returnValue As String = EvalToString(statement)

        ' Unlike EvalToInteger, this parse uses the invariant culture, which expects "." as the
        ' decimal separator.
        Return Double.Parse(returnValue, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Function EvalToString(ByVal statement As String) As String
        Dim o As Object = EvalToObject(statement)

        Return o.ToString()
    End Function

    ''' <summary>
    ''' Late-bound call to the compiled Eval method, passing the statement as its single expr
    ''' argument.
    ''' </summary>
    Public Shared Function EvalToObject(ByVal statement As String) As Object
        Return _evaluatorType.InvokeMember("Eval", BindingFlags.InvokeMethod, _
         Nothing, _evaluator, New Object() {statement})
    End Function
End Class
