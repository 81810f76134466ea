Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program through its own entry point on a UI thread, runs a test's steps on that
''' thread once the main window shows, and answers the dialogs that a click opens as a user would.
''' </summary>
Public Module Ui

    Public Sub WithProgram(steps As Action(Of Form))
        Dim failure As Exception = Nothing
        Dim thread As New Thread(
            Sub()
                Dim timer As New Windows.Forms.Timer With {.Interval = 100}
                AddHandler timer.Tick,
                    Sub()
                        Dim main As Form = Application.OpenForms.OfType(Of Form1)().FirstOrDefault()
                        If main Is Nothing OrElse Not main.Visible Then Return
                        timer.Stop()
                        Try
                            steps(main)
                        Catch ex As Exception
                            failure = ex
                        End Try
                        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToArray()
                            f.Close()
                        Next
                    End Sub
                timer.Start()
                Try
                    GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
                Catch ex As TargetInvocationException
                    failure = ex.InnerException
                End Try
            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        If Not thread.Join(120000) Then Throw New TimeoutException("The program did not close.")
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Public Function Find(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Clicks a button while a timer answers the dialogs it opens, in order: a path is typed into a
    ''' file dialog's name box and Open pressed; "OK" presses a message box's OK; "Cancel" presses a
    ''' dialog's Cancel. A dialog beyond those is closed and fails the test.
    ''' </summary>
    Public Sub ClickAnswering(form As Form, button As String, ParamArray answers() As String)
        Dim pending As New Queue(Of String)(answers)
        Dim unexpected As Integer = 0
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    Dim buttons = dialog.Controls.OfType(Of Button)()
                    Dim press = buttons.FirstOrDefault(Function(b) b.Text = "Open" OrElse b.Text = "OK")
                    If press Is Nothing OrElse Not dialog.Visible Then Continue For
                    If pending.Count = 0 Then
                        unexpected += 1
                    ElseIf pending.Peek() = "Cancel" Then
                        pending.Dequeue()
                        press = buttons.First(Function(b) b.Text = "Cancel")
                    ElseIf press.Text = "Open" Then
                        dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = pending.Dequeue()
                    Else
                        pending.Dequeue()
                    End If
                    press.PerformClick()
                Next
            End Sub
        timer.Start()
        Find(Of Button)(form, button).PerformClick()
        timer.Stop()
        Assert.Empty(pending)
        Assert.Equal(0, unexpected)
    End Sub

    ''' <summary>Loads the sequences, then the mass list and MGF file in the order given.</summary>
    Public Sub LoadFiles(main As Form, folder As String, ParamArray order() As String)
        ClickAnswering(main, "Button3", Path.Combine(folder, "proteins.txt"))
        For Each name In order
            ClickAnswering(main, If(name.EndsWith(".mgf"), "Button5", "Button4"), Path.Combine(folder, name))
        Next
    End Sub

    ''' <summary>Copies the test data into a new folder, so that a report lands beside a copy.</summary>
    Public Function DataCopy() As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        For Each file In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
        Return folder
    End Function

    Public Function Field(form As Form, name As String) As Object
        Return GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

End Module
