Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the tests' window work on one thread with a message loop, as the program has one. It
''' closes the message boxes the program shows, keeping their captions, and answers the dialogs
''' a test asks it to.
''' </summary>
Friend Module Ui

    Friend ReadOnly Boxes As New List(Of String)
    Private ReadOnly Answers As New Dictionary(Of Type, Action(Of Form))
    Private Host As Form

    Friend Sub Run(ByVal work As Action)
        If Host Is Nothing Then StartThread()
        Host.Invoke(work)
    End Sub

    Friend Function Run(Of T)(ByVal work As Func(Of T)) As T
        If Host Is Nothing Then StartThread()
        Return CType(Host.Invoke(work), T)
    End Function

    ''' <summary>
    ''' The next dialog of type T that opens is answered with answer.
    ''' </summary>
    Friend Sub Answer(Of T As Form)(ByVal answer As Action(Of T))
        SyncLock Answers
            Answers(GetType(T)) = Sub(dialog) answer(CType(dialog, T))
        End SyncLock
    End Sub

    ''' <summary>
    ''' Starts the ruler as the program does: a new RulerForm shown, its start run.
    ''' </summary>
    Friend Function StartRuler() As RulerForm
        Return Run(Function()
                       Dim ruler As New RulerForm
                       ruler.Show()
                       Application.DoEvents()
                       Return ruler
                   End Function)
    End Function

    ''' <summary>
    ''' A key on the ruler. The window system's answers to the last change are taken in first, as
    ''' between a user's presses, so a late one does not undo this key's change.
    ''' </summary>
    Friend Sub Press(ByVal ruler As RulerForm, ByVal key As Keys)
        Settle()
        Run(Sub() Call_(ruler, "OnKeyDown", New KeyEventArgs(key)))
        Settle()
    End Sub

    Private Sub Settle()
        Run(Sub()
                Threading.Thread.Sleep(50)
                Application.DoEvents()
            End Sub)
    End Sub

    ''' <summary>
    ''' A mouse event on the ruler panel, in its coordinates: "OnMouseDown", "OnMouseMove", ...
    ''' </summary>
    Friend Sub Mouse(ByVal ruler As RulerForm, ByVal what As String, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        Settle()
        Run(Sub() Call_(ruler.RulerPanel, what, New MouseEventArgs(button, 1, x, y, 0)))
        Settle()
    End Sub

    Friend Function Field(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(target)
    End Function

    Friend Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    Friend Function Call_(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function

    Friend Sub Close(ByVal ruler As RulerForm)
        Run(Sub() ruler.Dispose())
    End Sub

    Private Sub StartThread()
        Dim ready As New ManualResetEvent(False)
        Dim loopThread As New Thread(Sub()
                                         Host = New Form
                                         Dim handle As IntPtr = Host.Handle
                                         Dim closer As New Windows.Forms.Timer With {.Interval = 100}
                                         AddHandler closer.Tick, AddressOf CloseDialogs
                                         closer.Start()
                                         ready.Set()
                                         Application.Run()
                                     End Sub)
        loopThread.IsBackground = True
        loopThread.SetApartmentState(ApartmentState.STA)
        loopThread.Start()
        ready.WaitOne()
    End Sub

    Private Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' Message boxes, and the colour dialog of Windows Forms itself, are closed.
            If open.GetType().Namespace = "System.Windows.Forms" AndAlso open.GetType() IsNot GetType(Form) Then
                Boxes.Add(open.Text)
                open.Close()
            Else
                Dim answer As Action(Of Form) = Nothing
                SyncLock Answers
                    If open.Visible AndAlso Answers.TryGetValue(open.GetType(), answer) Then
                        Answers.Remove(open.GetType())
                    End If
                End SyncLock
                ' Posted, so that a dialog the answer opens is closed by the next tick.
                If answer IsNot Nothing Then Host.BeginInvoke(answer, open)
            End If
        Next
    End Sub

End Module
