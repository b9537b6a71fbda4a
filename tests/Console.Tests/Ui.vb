Imports System.Reflection
Imports System.Threading

' Runs the console as it runs: Interface.exe's Sub Main on one UI thread of the test AppDomain (so
' Interface is the entry assembly that plug-ins look up), on display :99 (tools/peers.sh). Every
' message box is answered with its first button and its text kept.
Module Ui
    Private ReadOnly Ready As New ManualResetEvent(False)
    Private Invoker As Control
    Private Failure As Exception
    Public ReadOnly Messages As New List(Of String)
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Private Sub Start()
        If Environment.GetEnvironmentVariable("DISPLAY") Is Nothing Then Environment.SetEnvironmentVariable("DISPLAY", ":99")
        Dim t As New Thread(Sub()
                                Invoker = New Control()
                                Invoker.CreateControl()
                                Dim closer As New System.Windows.Forms.Timer With {.Interval = 100}
                                AddHandler closer.Tick, AddressOf AnswerMessageBoxes
                                closer.Start()
                                AddHandler Application.ThreadException, Sub(sender, e) Failure = e.Exception
                                Ready.Set()
                                AppDomain.CurrentDomain.ExecuteAssembly(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Interface.exe"))
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Ready.WaitOne()
    End Sub

    Private Sub AnswerMessageBoxes(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                SyncLock Messages
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", Flags).GetValue(f)))
                End SyncLock
                CType(f.GetType().GetField("buttons", Flags).GetValue(f), Button())(0).PerformClick()
            End If
        Next
    End Sub

    ''' <summary>Runs the action on the UI thread; message boxes it shows are answered.</summary>
    Public Sub Run(action As Action)
        SyncLock Ready
            If Invoker Is Nothing Then Start()
        End SyncLock
        Failure = Nothing
        Dim done As IAsyncResult = Invoker.BeginInvoke(Sub()
                                                           Try
                                                               action()
                                                           Catch ex As Exception
                                                               Failure = ex
                                                           End Try
                                                       End Sub)
        If Not done.AsyncWaitHandle.WaitOne(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("The console did not answer within 2 minutes, after the messages [" & String.Join(" | ", Messages) & "]")
        If Failure IsNot Nothing Then Throw New Exception("On the UI thread, after the messages [" & String.Join(" | ", Messages) & "]: " & Failure.ToString(), Failure)
    End Sub

    ''' <summary>Ends Sub Main's message loop (the tray icon goes), so the test AppDomain can unload.</summary>
    Public Sub [Stop]()
        If Invoker Is Nothing Then Exit Sub
        Run(Sub()
                CType(Member(GetType([Interface].MainForm).Assembly.GetType("Interface.Main"), "nfiIcon"), NotifyIcon).Visible = False
                Application.ExitThread()
            End Sub)
    End Sub

    Public Function LastMessage() As String
        SyncLock Messages
            Return If(Messages.Count = 0, "", Messages(Messages.Count - 1))
        End SyncLock
    End Function

    ''' <summary>A member of the console's forms or modules that the test cannot see (Friend or Private).</summary>
    Public Function Member(target As Object, name As String) As Object
        Dim t As Type = If(TypeOf target Is Type, CType(target, Type), target.GetType())
        Dim o As Object = If(TypeOf target Is Type, Nothing, target)
        Dim p As PropertyInfo = t.GetProperty(name, Flags)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return t.GetField(name, Flags).GetValue(o)
    End Function

    Public Sub SetMember(target As Object, name As String, value As Object)
        Dim t As Type = If(TypeOf target Is Type, CType(target, Type), target.GetType())
        Dim o As Object = If(TypeOf target Is Type, Nothing, target)
        Dim p As PropertyInfo = t.GetProperty(name, Flags)
        If p IsNot Nothing Then p.SetValue(o, value) Else t.GetField(name, Flags).SetValue(o, value)
    End Sub

    Public Function CallMember(target As Object, name As String, ParamArray args() As Object) As Object
        Dim t As Type = If(TypeOf target Is Type, CType(target, Type), target.GetType())
        Dim o As Object = If(TypeOf target Is Type, Nothing, target)
        Dim m As MethodInfo = t.GetMethods(Flags).First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        Return m.Invoke(o, args)
    End Function
End Module
