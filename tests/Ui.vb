' Drives a tool's dialogs as a user would, from inside the tool's own message loop: each step
' waits on a WinForms timer until its condition holds, then acts once. Steps run in order; an
' action may start a nested loop of its own (a pick loop), and the next step still runs inside it.
Module Ui
    Public Function [Step](ByVal cond As Func(Of Boolean), ByVal act As Action) As Tuple(Of Func(Of Boolean), Action)
        Return Tuple.Create(cond, act)
    End Function

    Public Sub Drive(ByVal ParamArray steps() As Tuple(Of Func(Of Boolean), Action))
        Dim done As Integer = 0
        Dim timers As New List(Of Timer)
        ' A step that never comes true closes the dialogs after a while, so no test hangs.
        Dim watchdog As New Timer With {.Interval = 20000}
        AddHandler watchdog.Tick, Sub()
                                      watchdog.Stop()
                                      timers.ForEach(Sub(x) x.Stop())
                                      For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                          If f.GetType().Assembly IsNot GetType(SolidWorks.Interop.sldworks.SldWorks).Assembly Then f.Close()
                                      Next
                                  End Sub
        For k As Integer = 0 To steps.Length - 1
            Dim idx As Integer = k
            Dim t As New Timer With {.Interval = 20}
            timers.Add(t)
            AddHandler t.Tick, Sub()
                                   If done <> idx OrElse Not steps(idx).Item1.Invoke() Then Return
                                   t.Stop()
                                   done = idx + 1
                                   steps(idx).Item2.Invoke()
                                   If done = steps.Length Then watchdog.Stop()
                               End Sub
            t.Start()
        Next
        watchdog.Start()
    End Sub

    Public Function OpenForm(ByVal name As String) As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = name AndAlso f.Visible)
    End Function

    Public Function Ctl(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function
End Module
