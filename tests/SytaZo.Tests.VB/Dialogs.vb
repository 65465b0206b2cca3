Imports System.Linq

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal dialogs a call opens, as a user would: each one that shows while the call
''' runs is closed with the given result, and its caption is recorded.
''' </summary>
Module Dialogs

    Function Answer(ByVal action As Action, Optional ByVal result As DialogResult = DialogResult.Cancel) As List(Of String)
        Dim seen As New List(Of String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                                       seen.Add(f.Text)
                                       f.DialogResult = result
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function

End Module
