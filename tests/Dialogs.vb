' The forms of one program are driven from one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' For tests whose action shows message boxes: runs act and closes each modal window it opens.
''' </summary>
Public Module Dialogs
    ''' <summary>
    ''' Gives the number of message boxes closed.
    ''' </summary>
    Public Function Answered(act As Action) As Integer
        Dim n As Integer = 0
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                       n += 1
                                       f.Close()
                                   Next
                               End Sub
            t.Start()
            act()
        End Using
        Return n
    End Function
End Module
