Imports System
Imports System.Windows.Forms

Public Module CompilerHelper

    Public Function Compile(ByRef Compiler As Complier, ByVal Script As String) As Boolean
        Try
            If Script = "" Then Return False
            'Только если "шаблон" не компилировался или его содержание изменилось, то компилируем
            If Compiler.IsCompiled = True And Script = Compiler.Code Then
                'Ничего не делаем, поскольку "Шаблон" не изменился
            Else
                Compiler.Code = Script
                Return Compiler.Compile()
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function RunFunction(ByRef Compiler As Complier, ByVal FunctionName As String) As Boolean
        Try
            'Версия для работы без ошибок
            If Compiler.Errors.Count = 0 Then           'Если все без ошибок
                Compiler.IsCompiled = True
                Compiler.RunFunction(FunctionName)
                Return True
            End If
        Catch ex As Exception
            'Не запускаем, могут быть ошибки
        End Try
    End Function

End Module
