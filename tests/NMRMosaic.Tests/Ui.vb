Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms on one thread for the whole test run, answers its modal dialogs
''' the way a user would, and sets the installation and working folder a test starts from.
''' </summary>
Public Module Ui
    Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private UiThread As Thread
    Private WithEvents Ticker As System.Windows.Forms.Timer
    Private ReadOnly Replies As New Queue(Of String)
    ''' <summary>Every text a modal dialog showed, in order.</summary>
    Public ReadOnly Seen As New List(Of String)

    ''' <summary>Runs Body on the forms' thread and waits for it.</summary>
    Public Sub Run(ByVal Body As Action)
        If UiThread Is Nothing Then
            UiThread = New Thread(Sub()
                                      For Each Job In Work.GetConsumingEnumerable()
                                          Job()
                                      Next
                                  End Sub)
            UiThread.IsBackground = True
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        Dim Failure As Exception = Nothing
        Dim Done As New ManualResetEventSlim()
        Work.Add(Sub()
                     Try
                         Body()
                         Application.DoEvents()
                     Catch ex As Exception
                         Failure = ex
                     End Try
                     Done.Set()
                 End Sub)
        If Not Done.Wait(60000) Then Throw New TimeoutException("The forms' thread did not finish.")
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    ''' <summary>
    ''' Queues the answers for the next modal dialogs: "Yes" or "No" for YesNoChoice, a name (or
    ''' "nosave") for YourName, a key for GetKeyFromServer. OKMessage is always answered with OK.
    ''' </summary>
    Public Sub Answer(ByVal ParamArray Answers() As String)
        For Each Reply In Answers
            Replies.Enqueue(Reply)
        Next
        If Ticker Is Nothing Then
            Ticker = New System.Windows.Forms.Timer()
            Ticker.Interval = 50
        End If
        Ticker.Start()
    End Sub

    Private Function NextReply() As String
        If Replies.Count = 0 Then Return "No"
        Return Replies.Dequeue()
    End Function

    Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        For Each Dialog In Application.OpenForms.Cast(Of Form)().ToList()
            If Not Dialog.Visible OrElse Not Dialog.Modal Then Continue For
            If TypeOf Dialog Is OKMessage Then
                Seen.Add(Strng)
                CType(Dialog, OKMessage).OK.PerformClick()
            ElseIf TypeOf Dialog Is YesNoChoice Then
                Seen.Add(Strng)
                If NextReply() = "Yes" Then CType(Dialog, YesNoChoice).Yes.PerformClick() Else CType(Dialog, YesNoChoice).No.PerformClick()
            ElseIf TypeOf Dialog Is YourName Then
                Seen.Add("YourName")
                Dim Reply = NextReply()
                If Reply = "nosave" Then
                    CType(Dialog, YourName).NoSave.PerformClick()
                Else
                    CType(Dialog, YourName).NameBox.Text = Reply
                    CType(Dialog, YourName).OK.PerformClick()
                End If
            ElseIf TypeOf Dialog Is GetKeyFromServer Then
                Seen.Add("GetKeyFromServer")
                CType(Dialog, GetKeyFromServer).LicenseKey.Text = NextReply()
                CType(Dialog, GetKeyFromServer).OK.PerformClick()
            End If
        Next
    End Sub

    ''' <summary>The registry key of the installation, opened for writing.</summary>
    Public Function InstallKey() As RegistryKey
        Return Registry.LocalMachine.CreateSubKey("Software\ONSNPTBJD")
    End Function

    ''' <summary>
    ''' Closes every form, makes the installation fresh (Val1 0, Val3 9999, as stubs/install.sh
    ''' leaves it) and moves to a new working folder holding the program's data files.
    ''' </summary>
    Public Sub Fresh()
        CloseForms()
        Registry.LocalMachine.DeleteSubKeyTree("Software\ONSNPTBJD", False)
        Using Key = InstallKey()
            Key.SetValue("Val1", 0)
            Key.SetValue("Val3", 9999)
        End Using
        Dim Folder = Path.Combine(Path.GetTempPath(), "nmrmosaic-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(Folder, "c:"))
        For Each DataFile In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If Array.IndexOf({".wav", ".bmp", ".png", ".dat"}, Path.GetExtension(DataFile)) >= 0 Then File.Copy(DataFile, Path.Combine(Folder, Path.GetFileName(DataFile)))
        Next
        Environment.CurrentDirectory = Folder
        Replies.Clear()
        Seen.Clear()
    End Sub

    ''' <summary>Disposes every form the program made, the canvas last.</summary>
    Public Sub CloseForms()
        Run(Sub()
                For Each FormType In {GetType(AddMethyl), GetType(AddMethylene), GetType(AddMethine), GetType(AddQuat), GetType(AddFunctGrp), GetType(EditFunctGrp), GetType(ViewStructure), GetType(Problems), GetType(Ruler), GetType(ProblemHelp), GetType(HelpWindow), GetType(Form1)}
                    Dim Field = FormType.GetField("FormDefInstance", BindingFlags.NonPublic Or BindingFlags.Static)
                    Dim Instance = CType(Field.GetValue(Nothing), Form)
                    If Instance IsNot Nothing AndAlso Not Instance.IsDisposed Then Instance.Dispose()
                Next
            End Sub)
    End Sub

    ''' <summary>Starts the canvas as the program does, answering its dialogs with Answers.</summary>
    Public Sub StartForm1(ByVal ParamArray Answers() As String)
        Run(Sub()
                Answer(Answers)
                Form1.DefInstance.Refresh()
            End Sub)
    End Sub

    ''' <summary>Raises a mouse event on the canvas through Control's own handlers.</summary>
    Public Sub Mouse(ByVal EventName As String, ByVal Button As MouseButtons, ByVal X As Single, ByVal Y As Single)
        Dim Handler = GetType(Control).GetMethod("On" & EventName, BindingFlags.NonPublic Or BindingFlags.Instance)
        Handler.Invoke(Form1.DefInstance, {New MouseEventArgs(Button, 1, CInt(X), CInt(Y), 0)})
    End Sub

    ''' <summary>Drags the part whose center is at (FromX, FromY) to (ToX, ToY).</summary>
    Public Sub Drag(ByVal FromX As Single, ByVal FromY As Single, ByVal ToX As Single, ByVal ToY As Single, Optional ByVal Button As MouseButtons = MouseButtons.Left)
        Run(Sub()
                Mouse("MouseDown", Button, FromX, FromY)
                Mouse("MouseMove", Button, ToX, ToY)
                Mouse("MouseUp", Button, ToX, ToY)
            End Sub)
    End Sub
End Module
