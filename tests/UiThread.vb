Imports System.Collections.Concurrent
Imports System.Runtime.ExceptionServices
Imports System.Threading

''' <summary>
''' Runs test code on one thread, as the program runs on its UI thread: the default instance
''' Form1 that the Procedures module uses belongs to the thread that uses it. A message box that
''' the code shows is closed and fails the test, so a broken job fails instead of waiting.
''' </summary>
Friend Class UiThread
    Private Shared ReadOnly Work As New BlockingCollection(Of Action)

    Shared Sub New()
        Dim worker As New Thread(Sub()
                                     For Each item In Work.GetConsumingEnumerable()
                                         item()
                                     Next
                                 End Sub) With {.IsBackground = True}
        worker.SetApartmentState(ApartmentState.STA)
        worker.Start()
    End Sub

    Public Shared Sub Run(body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim messages As New List(Of String)
        Using done As New ManualResetEventSlim()
            Work.Add(Sub()
                         Dim watchdog As New System.Windows.Forms.Timer With {.Interval = 200}
                         AddHandler watchdog.Tick, Sub() CloseMessageBoxes(messages)
                         watchdog.Start()
                         Try
                             body()
                         Catch ex As Exception
                             failure = ExceptionDispatchInfo.Capture(ex)
                         Finally
                             watchdog.Dispose()
                             done.Set()
                         End Try
                     End Sub)
            done.Wait()
        End Using
        failure?.Throw()
        Assert.Empty(messages)
    End Sub

    Private Shared Sub CloseMessageBoxes(messages As List(Of String))
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            messages.Add(String.Join(" ", box.Controls.Cast(Of Control)().Select(Function(c) c.Text)) & " " & box.Text)
            box.Close()
        Next
    End Sub
End Class
