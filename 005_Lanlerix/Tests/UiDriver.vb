Imports System.Reflection
Imports System.Threading

''' <summary>
''' Plays the user: every window that opens is handed once to the script on its own thread; message
''' boxes are read into Messages and closed. A script's failure is thrown again by Dispose.
''' </summary>
Public NotInheritable Class UiDriver
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' The answer given to message boxes; None closes them.
    ''' </summary>
    Public Property Answer As DialogResult = DialogResult.None
    Private ReadOnly _script As Action(Of Form)
    Private ReadOnly _seen As New HashSet(Of Form)
    Private ReadOnly _thread As Thread
    Private _running As Boolean = True
    Private _failure As Exception

    Public Sub New(ByVal script As Action(Of Form))
        _script = script
        _thread = New Thread(AddressOf Poll) With {.IsBackground = True}
        _thread.Start()
    End Sub

    Private Sub Poll()
        While Volatile.Read(_running)
            Thread.Sleep(150)
            Dim forms As New List(Of Form)
            Try
                For Each f As Form In Application.OpenForms
                    forms.Add(f)
                Next
            Catch ex As InvalidOperationException
                Continue While
            End Try
            For Each f As Form In forms
                If Not f.IsHandleCreated OrElse Not f.Visible OrElse _seen.Contains(f) Then Continue For
                _seen.Add(f)
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Dim form As Form = f
                If text IsNot Nothing Then
                    SyncLock Messages
                        Messages.Add(CStr(text.GetValue(form)))
                    End SyncLock
                    form.BeginInvoke(New Action(Sub()
                                                    If Answer = DialogResult.None Then form.Close() Else form.DialogResult = Answer
                                                End Sub))
                Else
                    form.BeginInvoke(New Action(Sub() Play(form)))
                End If
            Next
        End While
    End Sub

    Private Sub Play(ByVal form As Form)
        Try
            _script(form)
        Catch ex As Exception
            If _failure Is Nothing Then _failure = ex
            form.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The control of that name on the form.
    ''' </summary>
    Public Shared Function Find(Of T As Control)(ByVal owner As Control, ByVal name As String) As T
        Return CType(owner.Controls.Find(name, True)(0), T)
    End Function

    Public Shared Sub Click(ByVal owner As Control, ByVal name As String)
        Find(Of Button)(owner, name).PerformClick()
    End Sub

    ''' <summary>
    ''' Lets the form's thread work until the condition holds (at most 20 s).
    ''' </summary>
    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not condition() AndAlso watch.Elapsed < TimeSpan.FromSeconds(20)
            Application.DoEvents()
            Thread.Sleep(50)
        End While
        Xunit.Assert.True(condition())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Volatile.Write(_running, False)
        _thread.Join()
        If _failure IsNot Nothing Then Throw New Exception("The script failed: " & _failure.Message, _failure)
    End Sub
End Class
