Imports System.Reflection

' The forms share one display and My.Forms keeps one default instance a thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's own forms: their handlers are private, so they are called by name, as the
''' forms' event wiring calls them.
''' </summary>
Module Ui
    Public Function Run(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(target, args)
    End Function

    Public Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

    Public Sub Pump(ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < until
    End Sub

    Public Function NewHome() As String
        Dim home As String = IO.Path.Combine(IO.Path.GetTempPath(), "zoom-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(home)
        Return home
    End Function

    ''' <summary>
    ''' The program's main window, as My.Forms makes it, with its settings file in home.
    ''' </summary>
    Public Function ShowZoom(home As String) As frmZoom
        Dim f As frmZoom = Global.Zoom.My.MyProject.Forms.frmZoom
        f.HomePath = home
        f.Show()
        Pump(200)
        Return f
    End Function

    ''' <summary>
    ''' Calls open, which shows a modal form of the named type; check runs on that form, which is
    ''' then closed. What check throws is thrown here.
    ''' </summary>
    Public Sub Modal(typeName As String, open As Action, check As Action(Of Form))
        Dim failure As Exception = Nothing, seen As Boolean = False
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                     If f.GetType().Name = typeName AndAlso f.Visible Then
                                         tmr.Stop()
                                         seen = True
                                         Pump(200)
                                         Try
                                             check(f)
                                         Catch ex As Exception
                                             failure = ex
                                         End Try
                                         f.Close()
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        open()
        tmr.Dispose()
        Assert.True(seen, typeName & " was not shown")
        If failure IsNot Nothing Then Throw failure
    End Sub
End Module
