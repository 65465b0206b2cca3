Imports System.IO
Imports SytaZo.Compiler

''' <summary>
''' Form scripts, compiled source and expressions. The compiler references the files that the program
''' ships beside it (under dotnet test, the testhost's folder), so each test puts them there and removes
''' them afterwards, with the Temp folder that Compile() makes; vbnc's stand-in comes from stubs/.
''' </summary>
Public Class CompilerTests
    Implements IDisposable

    ''' <summary>
    ''' Each name is copied as name &amp; ".dll" from the test output folder into
    ''' Application.StartupPath. A file already there is left alone and is not deleted afterwards.
    ''' </summary>
    Private Shared ReadOnly Shipped As String() = {"Janus.Windows.UI.v3", "Janus.Windows.Common.v3", "Janus.Data.v3", "Janus.Windows.GridEx.v3", "SytaZo.SystemFramework", "SytaZo.Controls"}
    ''' <summary>
    ''' This holds only the files this instance copied, so Dispose deletes those and never a file
    ''' that was there before the test.
    ''' </summary>
    Private ReadOnly placed As New List(Of String)
    Private ReadOnly temp As String = Path.Combine(Application.StartupPath, "Temp")
    ''' <summary>
    ''' This is read when the instance is built, before any test calls Compile, so Dispose removes
    ''' Temp only if this test created it.
    ''' </summary>
    Private ReadOnly hadTemp As Boolean = Directory.Exists(temp)

    Public Sub New()
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        ' BaseDirectory ends with a separator, so five "../" steps climb from the framework folder
        ' through the config folder, bin, SytaZo.Tests.VB and tests to the folder above tests.
        Dim stubs As String = Path.GetFullPath(Path.Combine(bin, "../../../../../stubs"))
        ' Putting stubs first means an executable of the same name there is found before any later
        ' PATH entry. The change is process-wide and is never undone.
        Environment.SetEnvironmentVariable("PATH", stubs & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        For Each name As String In Shipped
            Dim target As String = Path.Combine(Application.StartupPath, name & ".dll")
            ' The single-line If runs both statements after ':' under the condition, so only files
            ' this constructor copied are added to placed.
            If Not IO.File.Exists(target) Then IO.File.Copy(Path.Combine(bin, name & ".dll"), target) : placed.Add(target)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        placed.ForEach(AddressOf IO.File.Delete)
        If Not hadTemp AndAlso Directory.Exists(temp) Then Directory.Delete(temp, True)
    End Sub

    <Fact>
    Public Sub AScriptRunsOnTheFieldsOfItsFormsAndReportsErrorsByScriptLine()
        Dim compiler As New Complier()
        Dim form As New Form(), main As New Form()
        form.Controls.Add(New TextBox With {.Name = "Name", .Text = "Ann"})
        main.Controls.Add(New TextBox With {.Name = "Total", .Text = "12"})
        Dim script As String = "Public Function Summary() As String" & vbLf &
            "    «Name».Text = UCase(fld.Name.Text)" & vbLf &
            "    Return «Name».Text & "" "" & ParentForm.Total.Text" & vbLf &
            "End Function"

        Assert.True(CompilerHelper.Compile(compiler, script))
        Assert.Empty(compiler.Errors)
        ' Forms and MainForm are set only after compiling, so the script finds its controls when
        ' it runs, not when it is built.
        compiler.Forms = form : compiler.MainForm = main
        Assert.True(CompilerHelper.RunFunction(compiler, "Summary"))
        Assert.Equal("ANN 12", compiler.ReturnValue)
        Assert.Equal("ANN", form.Controls("Name").Text)

        ' The same code again is not recompiled: the script keeps its Forms.
        form.Controls("Name").Text = "Bob"
        CompilerHelper.Compile(compiler, script)
        CompilerHelper.RunFunction(compiler, "Summary")
        Assert.Equal("BOB 12", compiler.ReturnValue)

        ' Each Return names an undeclared identifier, so the two script lines give two errors.
        Assert.False(CompilerHelper.Compile(compiler, "Public Function Broken() As String" & vbLf & "    Return Missing" & vbLf & "    Return Lost" & vbLf & "End Function"))
        Assert.False(compiler.IsCompiled)
        Assert.Equal(2, compiler.Errors.Count)
        ' A Count of 2 read at indexes 1 and 2 shows that Errors is indexed from 1.
        Assert.StartsWith("Line 2,", CStr(compiler.Errors(1)))
        Assert.StartsWith("Line 3,", CStr(compiler.Errors(2)))
        ' After a failed compile the old function no longer runs, and ReturnValue keeps "BOB 12"
        ' from the last good run.
        Assert.False(CompilerHelper.RunFunction(compiler, "Summary"))
        Assert.Equal("BOB 12", compiler.ReturnValue)

        ' A warning alone does not stop the script from running.
        Assert.True(CompilerHelper.Compile(compiler, "Public Function Warned() As String" & vbLf & "    Dim unused As Integer" & vbLf & "    Return ""ok""" & vbLf & "End Function"))
        Assert.True(CompilerHelper.RunFunction(compiler, "Warned"))
        Assert.Equal("ok", compiler.ReturnValue)
    End Sub

    <Fact>
    Public Sub GivenSourceIsBuiltToItsFileAndLoadsFromThere()
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".dll")
        Dim compiler As New Complier()

        ' The source declares a Forms class, and SetProperty and GetProperty act on its Total
        ' property.
        Assert.True(compiler.Compile(file, "Public Class Forms" & vbLf & "    Public Property Total As Integer = 5" & vbLf & "End Class"))
        compiler.SetProperty("Total", 8)
        Assert.Equal(8, compiler.GetProperty("Total"))

        ' The second instance reads the built file and sees the initializer's 5, not the 8 set on
        ' the first instance.
        Dim loaded As New Complier()
        loaded.LoadAssembly(file)
        Assert.Equal(5, loaded.GetProperty("Total"))
        IO.File.Delete(file)

        ' Every error is reported, a warning alone builds, and source with no Forms class reports
        ' the calls made on it.
        Assert.False(compiler.Compile(file, "Public Class Forms" & vbLf & "    Public A As Missing" & vbLf & "    Public B As Lost" & vbLf & "End Class"))
        Assert.False(compiler.IsCompiled)
        Assert.Equal(2, compiler.Errors.Count)
        Dim other As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".dll")
        ' This source has no Forms class, and its unused local only raises a warning, so the build
        ' succeeds.
        Assert.True(compiler.Compile(other, "Public Class Other" & vbLf & "    Function F() As Integer" & vbLf & "        Dim unused As Integer" & vbLf & "    End Function" & vbLf & "End Class"))
        Assert.True(compiler.IsCompiled)
        ' Calling a function that does not exist adds a warning with "Error in Go" instead of
        ' throwing, and GetProperty returns Nothing because there is no Forms class.
        compiler.RunFunction("Go")
        Assert.Contains(compiler.Warnings.Cast(Of String)(), Function(w) w.Contains("Error in Go"))
        Assert.Null(compiler.GetProperty("Total"))
        IO.File.Delete(other)
    End Sub

    <Fact>
    Public Sub ExpressionsEvaluateToTheirTypes()
        Assert.Equal(42, Evaluator.EvalToInteger("6*7"))
        Assert.Equal(3.5, Evaluator.EvalToDouble("7/2"))
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes decimals with a comma, so this checks that "7/2" still gives 3.5 there.
        ' Finally restores the culture so later tests are unaffected.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Equal(3.5, Evaluator.EvalToDouble("7/2"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.False(Evaluator.EvalToBoolean("1>2"))
        Assert.True(Evaluator.EvalToBoolean("2>1"))
        ' An incomplete expression such as "1>" gives False rather than an exception.
        Assert.False(Evaluator.EvalToBoolean("1>"))
    End Sub

End Class
