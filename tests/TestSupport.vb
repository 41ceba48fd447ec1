Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Helpers the tests share: child programs under Mono, dialogs answered, private members.</summary>
Public Module TestSupport
    ''' <summary>
    ''' The test assembly's own folder, where the built programs, ScanDriver.exe and libgcicamera.so
    ''' are looked for.
    ''' </summary>
    Public ReadOnly OutputFolder As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly InitLogName As String = "スキャナ保存ヘルパーイベントログ初期設定.exe"
    ''' <summary>
    ''' Four levels up from the output folder, then stubs/camera/sample.jpg; GetFullPath resolves
    ''' the .. parts.
    ''' </summary>
    Public ReadOnly SamplePicture As String = Path.GetFullPath(Path.Combine(OutputFolder, "..", "..", "..", "..", "stubs", "camera", "sample.jpg"))

    Public Function NewFolder() As String
        ' A new folder under the temp directory on each call, named by a GUID in 32-digit form so
        ' calls never share one.
        Dim folder = Path.Combine(Path.GetTempPath(), "ssh-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Runs a program of the build under Mono and returns its exit code and standard output.</summary>
    Public Function RunProgram(program As String, args As String(), workFolder As String,
                               Optional env As Dictionary(Of String, String) = Nothing) As (ExitCode As Integer, Output As String)
        ' UseShellExecute must be False for output redirection and the environment settings; each
        ' argument is wrapped in double quotes so spaces survive.
        Dim start As New ProcessStartInfo("mono") With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = workFolder,
            .Arguments = String.Join(" ", {program}.Concat(args).Select(Function(a) """" & a & """"))}
        If env IsNot Nothing Then
            For Each pair In env
                ' Added to the environment copied from this process, overriding any value of the
                ' same name.
                start.EnvironmentVariables(pair.Key) = pair.Value
            Next
        End If
        Using child = Process.Start(start)
            ' Output is read asynchronously before the wait, so a child that fills the pipe cannot
            ' stall while the test waits for it.
            Dim output = child.StandardOutput.ReadToEndAsync()
            ' Up to two minutes; a child still running fails the test with the program's path.
            Assert.True(child.WaitForExit(120000), program & " did not end")
            Return (child.ExitCode, output.Result)
        End Using
    End Function

    ''' <summary>Runs action and answers every modal dialog it opens with answer; returns each dialog's text.</summary>
    Public Function AnswerDialogs(action As Action, Optional answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim texts As New List(Of String)
        ' A WinForms Timer ticks on this thread's message loop, which keeps running inside a modal
        ' dialog, so each tick can close what action opened.
        Using timer As New Timer With {.Interval = 150}
            AddHandler timer.Tick,
                Sub()
                    ' ToList copies the open forms before any is closed; only modal forms are
                    ' answered.
                    For Each open In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                        ' A form with a private msgbox_text field gives that text, any other modal
                        ' form its title.
                        Dim message = open.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                        texts.Add(If(message Is Nothing, open.Text, CStr(message.GetValue(open))))
                        ' Setting DialogResult ends the modal loop that showed the form.
                        open.DialogResult = answer
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    Public Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        ' Finds an instance method by name, public or not; a missing name makes the Invoke fail.
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Public Function GetPrivate(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function
End Module
