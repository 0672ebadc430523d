Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

''' <summary>
''' Runs the program's forms on one thread, as the program does, and answers the dialogs they open
''' the way a user would: each expected dialog is queued before the click that opens it. Message
''' boxes nobody expects are read into Messages and closed with OK (or No).
''' </summary>
Public Module Ui
    ''' <summary>
    ''' Actions posted by Run and taken in order by the form thread; each Run waits for its own
    ''' action before returning, so tests never overlap on that thread.
    ''' </summary>
    Private ReadOnly work As New BlockingCollection(Of Action)
    ''' <summary>
    ''' Created by the first Run and reused after that. STA is required for Windows Forms dialogs,
    ''' and making it a background thread stops it from keeping the test process alive.
    ''' </summary>
    Private uiThread As Thread
    ''' <summary>
    ''' Queued answers, each a matcher and an action. Only the head is tried against open forms, so
    ''' expected dialogs must open in the same order their answers were queued.
    ''' </summary>
    Private ReadOnly pending As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    ''' <summary>
    ''' Forms already given an answer. A form stays visible until its posted answer runs, so without
    ''' this set a later tick would answer it again. CloseAll empties it.
    ''' </summary>
    Private ReadOnly handled As New HashSet(Of Form)
    Public ReadOnly Messages As New List(Of String)

    Public Sub Run(ByVal body As Action)
        If uiThread Is Nothing Then
            uiThread = New Thread(AddressOf RunForms)
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.IsBackground = True
            uiThread.Start()
        End If
        Dim failure As Exception = Nothing
        Dim finished As New ManualResetEventSlim
        work.Add(Sub()
                     Try
                         ' Answers and messages left by an earlier test are dropped before this
                         ' body runs.
                         pending.Clear()
                         Messages.Clear()
                         body()
                         ' A queued answer that is still waiting means its dialog never appeared,
                         ' so the test fails even if the body itself passed.
                         If pending.Count > 0 Then Throw New Xunit.Sdk.XunitException(pending.Count & " expected dialog(s) never opened")
                     Catch ex As Exception
                         failure = ex
                     Finally
                         ' Runs whether the body passed or failed, so the next test starts with no
                         ' open forms and a fresh MainPage.
                         CloseAll()
                         finished.Set()
                     End Try
                 End Sub)
        ' If the body hangs, only the test thread gives up here. The form thread stays busy, and
        ' later Runs queue up behind it.
        If Not finished.Wait(TimeSpan.FromMinutes(1)) Then Throw New TimeoutException("the forms did not answer")
        ' Rethrows the body's exception on the test thread with its original stack trace.
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Sub RunForms()
        ' The timer belongs to this thread, so its ticks fire only while this thread pumps
        ' messages: inside modal dialogs the body opens, or in Pump's DoEvents. They do not fire
        ' while it waits for the next action.
        Dim ticker As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler ticker.Tick, AddressOf AnswerDialogs
        ticker.Start()
        For Each item As Action In work.GetConsumingEnumerable()
            item()
        Next
    End Sub

    ''' <summary>Queues the answer to the next dialog of type T.</summary>
    Public Sub Answer(Of T As Form)(ByVal act As Action(Of T))
        ' The matcher checks the runtime type, and the wrapper casts the form back to T for the
        ' caller's action.
        pending.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) TypeOf f Is T, Sub(f) act(CType(f, T))))
    End Sub

    Public Sub AnswerPassword(ByVal text As String)
        Answer(Of QuanoRia.Password)(Sub(p)
                                         p.txPassword.Text = text
                                         p.Button1.PerformClick()
                                     End Sub)
    End Sub

    ''' <summary>Answers the next of Mono's common dialogs (print, save) titled title.</summary>
    Public Sub AnswerDialog(ByVal title As String, ByVal act As Action(Of Form))
        ' Matched by Mono's internal form class name plus the window caption.
        pending.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) f.GetType.Name = "DialogForm" AndAlso f.Text = title, act))
    End Sub

    ''' <summary>Types text into Visual Basic's InputBox and presses OK.</summary>
    Public Sub AnswerInput(ByVal text As String)
        ' Matches only a form whose exact type is Form, not any subclass. The first TextBox found
        ' is the input field.
        pending.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) f.GetType Is GetType(Form),
            Sub(f)
                FindControls(Of TextBox)(f)(0).Text = text
                Press(f, "OK")
            End Sub))
    End Sub

    ''' <summary>Answers the next message box with the named button, keeping its text in Messages.</summary>
    Public Sub Reply(ByVal button As String)
        pending.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(AddressOf IsMessageBox,
            Sub(f)
                Messages.Add(MessageText(f))
                Press(f, button)
            End Sub))
    End Sub

    Public Function IsMessageBox(ByVal f As Form) As Boolean
        Return f.GetType.Name = "MessageBoxForm"
    End Function

    Private Function MessageText(ByVal f As Form) As String
        ' Reads Mono's private message field through reflection.
        Return CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Function

    ''' <summary>
    ''' Searches depth-first, adding each control before its own descendants.
    ''' </summary>
    Public Function FindControls(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then found.Add(CType(c, T))
            found.AddRange(FindControls(Of T)(c))
        Next
        Return found
    End Function

    Public Sub Press(ByVal f As Form, ByVal text As String)
        ' Ampersand mnemonic markers are removed first, so a button captioned "&OK" matches "OK".
        ' The first match is clicked.
        FindControls(Of Button)(f).Find(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        ' Reversed so the most recently opened form, usually the topmost dialog, is checked first.
        Dim forms As List(Of Form) = Application.OpenForms.Cast(Of Form).Reverse.ToList
        For Each f As Form In forms
            If Not f.Visible OrElse f.IsDisposed OrElse handled.Contains(f) Then Continue For
            Dim act As Action(Of Form) = Nothing
            ' A message box that does not match the head of the queue gets the default answer
            ' below, and the queued answer keeps waiting.
            If pending.Count > 0 AndAlso pending(0).Key(f) Then
                act = pending(0).Value
                pending.RemoveAt(0)
            ElseIf IsMessageBox(f) Then
                act = Sub(m)
                          Messages.Add(MessageText(m))
                          ' A box with an OK button is closed with OK. Any other box, such as
                          ' Yes/No, is answered No.
                          Press(m, If(FindControls(Of Button)(m).Exists(Function(b) b.Text.Replace("&", "") = "OK"), "OK", "No"))
                      End Sub
            End If
            If act IsNot Nothing Then
                handled.Add(f)
                ' Posted, so a dialog that this answer opens is answered in its own turn.
                Dim target As Form = f
                f.BeginInvoke(New MethodInvoker(Sub() act(target)))
                ' At most one form is answered per 50 ms tick.
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Lets the forms run (timers, posted answers) until the condition holds.</summary>
    Public Function Pump(ByVal condition As Func(Of Boolean), Optional ByVal timeoutMs As Integer = 10000) As Boolean
        Dim until As DateTime = DateTime.Now.AddMilliseconds(timeoutMs)
        While DateTime.Now < until
            ' DoEvents lets the timer and posted answers run while the body waits, so Pump only
            ' works when called on the form thread.
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(20)
        End While
        ' One last check after the deadline, so a condition that came true during the final sleep
        ' still counts.
        Return condition()
    End Function

    Private Sub CloseAll()
        ' Copied to a list first, because disposing a form removes it from OpenForms while the
        ' loop runs.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            Try
                f.Dispose()
            Catch ex As Exception
            End Try
        Next
        handled.Clear()
        ' Clears the My.Forms default instance, so the next Start builds a new MainPage instead of
        ' using a disposed one.
        QuanoRia.My.MyProject.Forms.MainPage = Nothing
    End Sub
End Module
