Imports System.Reflection
Imports System.Threading
Imports System.Collections.Concurrent

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs every test body on one long-lived STA thread: the form's single-instance mutex and the
''' windows of Mono's WinForms stay on the thread that made them.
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

    ''' <summary>Calls a private member of the form (an event handler or a routine) by name.</summary>
    Public Function Invoke(o As Object, name As String, ParamArray args() As Object) As Object
        Dim t = o.GetType()
        While t.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public) Is Nothing
            t = t.BaseType
        End While
        Return t.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(o, args)
    End Function

    Public Function Field(o As Object, name As String) As Object
        Dim t = o.GetType()
        Dim f As FieldInfo = Nothing
        While f Is Nothing AndAlso t IsNot Nothing
            f = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            t = t.BaseType
        End While
        Return f.GetValue(o)
    End Function

    ''' <summary>Runs the form's message loop as the program does; False when it was still open 5 s on.</summary>
    Public Function RunEnds(f As Form) As Boolean
        Dim ended = True
        Dim guard As New System.Windows.Forms.Timer With {.Interval = 5000}
        AddHandler guard.Tick, Sub()
                                   ended = False
                                   f.Close()
                               End Sub
        guard.Start()
        Application.Run(f)
        guard.Dispose()
        Return ended
    End Function

    ''' <summary>Types a key into a box's KeyPress handler; True when the box takes it.</summary>
    Public Function Key(f As Object, box As String, c As Char) As Boolean
        Dim e As New KeyPressEventArgs(c)
        Invoke(f, box & "_KeyPress", Nothing, e)
        Return Not e.Handled
    End Function
End Module

''' <summary>
''' Answers the dialogs the form opens, as a user would: notes each message box's text and
''' presses Answer; gives the file dialogs FileName and presses Open/Save (Mono's dialog forms).
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Public FileName As String
    Private WithEvents Poll As New System.Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        Poll.Start()
    End Sub

    Private Sub Poll_Tick(sender As Object, e As EventArgs) Handles Poll.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(Field(f, "msgbox_text")))
                f.DialogResult = Answer
            ElseIf f.GetType().Name = "DialogForm" Then
                Dim dlg = Field(f, "owner")
                CType(Field(dlg, "fileNameComboBox"), ComboBox).Text = FileName
                Invoke(dlg, "OnClickOpenSaveButton", Nothing, EventArgs.Empty)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Poll.Dispose()
    End Sub
End Class
