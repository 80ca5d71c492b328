Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every test body runs on one STA thread, as the program's forms do: frmMain's single-instance
''' mutex belongs to the thread that first takes it.
''' </summary>
Friend Module Ui
    Private ReadOnly work As New BlockingCollection(Of Action)
    Private ReadOnly worker As Thread = StartWorker()

    Private Function StartWorker() As Thread
        Dim t As New Thread(Sub()
                                For Each a In work.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    Public Sub Run(body As Action)
        Dim err As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         err = ex
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ''' <summary>Calls a private member of the form by name.</summary>
    Public Function Invoke(o As Object, name As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, args)
    End Function

    ''' <summary>Types a key into a size box; True when the box takes it.</summary>
    Public Function Key(f As Object, box As String, c As Char) As Boolean
        Dim e As New KeyPressEventArgs(c)
        Invoke(f, box & "_KeyPress", Nothing, e)
        Return Not e.Handled
    End Function
End Module

''' <summary>Answers the message boxes the form opens (Mono's MessageBoxForm) and notes their text.</summary>
Friend Class Dialogs
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Private WithEvents Tick As New System.Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Dispose()
    End Sub
End Class
