''' <summary>
''' Answers the modal dialogs (forms and message boxes) that a flow opens, so that a test can run
''' the flow as the user would: a timer on the UI thread hands each newly opened form to the
''' test's handler, which fills it in and closes it.
''' </summary>
Public Module Dialogs

    ''' <summary>
    ''' Runs action; every form opened meanwhile (not open before) goes once to answer, in order.
    ''' Message boxes are closed with their default button unless answer closes them itself.
    ''' Returns the titles of the forms seen.
    ''' </summary>
    Public Function WithDialogs(ByVal action As Action, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim before As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   ' Mono can tick while it makes a form visible, before its Shown event: wait for Shown.
                                   If before.Contains(f) OrElse handled.Contains(f) OrElse Not f.Visible OrElse Not Shown.GetValue(f) Then Continue For
                                   handled.Add(f)
                                   seen.Add(f.Text)
                                   If answer IsNot Nothing Then answer(f)
                                   If f.Visible AndAlso f.Modal Then
                                       If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    Private ReadOnly Shown As Reflection.FieldInfo = GetType(Form).GetField("shown_raised", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    ''' <summary>Pumps messages until done() holds or the seconds run out.</summary>
    Public Function WaitFor(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until done()
            If Now > until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>The text of a message box (Mono's MessageBoxForm), or Nothing for another form.</summary>
    Public Function MessageText(ByVal f As Form) As String
        Return f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)
    End Function

    ''' <summary>The control of that name anywhere on the form.</summary>
    Public Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return CType(f.Controls.Find(name, True).First(), T)
    End Function
End Module
