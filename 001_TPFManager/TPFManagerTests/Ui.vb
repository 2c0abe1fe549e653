<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a program's start on a thread of its own and plays the test's steps on the windows that
''' open, one step a window, as a person answers them; a step that opens a modal window hands the
''' next step that window.
''' </summary>
Friend Module Ui
    Public Sub Run(ByVal start As Action, ByVal ParamArray steps As Action(Of Form)())
        Dim failure As Exception = Nothing
        Dim queue As New Queue(Of Action(Of Form))(steps)
        Dim program As New Thread(Sub()
                                      Try
                                          Arm(queue, Sub(e) If failure Is Nothing Then failure = e)
                                          start()
                                      Catch e As Exception
                                          If failure Is Nothing Then failure = e
                                      End Try
                                  End Sub)
        program.SetApartmentState(ApartmentState.STA)
        program.Start()
        If Not program.Join(60000) AndAlso failure Is Nothing Then failure = New TimeoutException("The program did not end; steps left: " & queue.Count)
        If TypeOf failure Is TargetInvocationException Then failure = failure.InnerException
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        Assert.Empty(queue)
    End Sub

    Private Sub Arm(ByVal steps As Queue(Of Action(Of Form)), ByVal fail As Action(Of Exception))
        If steps.Count = 0 Then Exit Sub
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso Not f.IsDisposed)
                                   If top Is Nothing Then Exit Sub
                                   timer.Dispose()
                                   If steps.Count = 0 Then Exit Sub
                                   Dim [step] = steps.Dequeue()
                                   Arm(steps, fail)
                                   Try
                                       [step](top)
                                   Catch e As Exception
                                       fail(e)
                                       steps.Clear()
                                       CloseAll()
                                   End Try
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>After a failed step, closes whatever window is on top until the program ends.</summary>
    Private Sub CloseAll()
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub() Application.OpenForms.Cast(Of Form)().LastOrDefault()?.Close()
        timer.Start()
    End Sub

    ''' <summary>A step for a message box: checks its text, then clicks the button of that caption.</summary>
    Public Function Answer(ByVal text As String, Optional ByVal button As String = "OK") As Action(Of Form)
        Return Sub(box)
                   Assert.Equal(text, Message(box))
                   Press(box, button)
               End Sub
    End Function

    ''' <summary>The text of a message box, or else the window's title.</summary>
    Public Function Message(ByVal box As Form) As String
        Dim text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(text IsNot Nothing, CStr(text.GetValue(box)), box.Text)
    End Function

    ''' <summary>Clicks the button of that caption in a window.</summary>
    Public Sub Press(ByVal window As Control, ByVal caption As String)
        DirectCast(All(window).First(Function(c) TypeOf c Is Button AndAlso c.Text.Replace("&", "") = caption), Button).PerformClick()
    End Sub

    Private Function All(ByVal parent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each child As Control In parent.Controls
            found.Add(child)
            found.AddRange(All(child))
        Next
        Return found
    End Function

    ''' <summary>A private member of the platform's own dialogs, where a person types or picks.</summary>
    Public Function Field(ByVal owner As Object, ByVal name As String) As Object
        Dim type = owner.GetType()
        Do While type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing
            type = type.BaseType
        Loop
        Return type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
    End Function
End Module
