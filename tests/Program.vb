Imports NUnit.Framework.Api
Imports NUnit.Framework.Interfaces
Imports NUnit.Framework.Internal

<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>Runs every test of this assembly on one thread and ends with "N passed, N failed".</summary>
Module Program
    ''' <summary>
    ''' Captured once at startup, so the listener writes to the console the process began with.
    ''' </summary>
    Private ReadOnly Out As IO.TextWriter = Console.Out

    Function Main(ByVal args As String()) As Integer
        Dim runner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        ' Zero workers makes tests run on this STA thread, where the WinForms timer in UI can
        ' tick.
        runner.Load(GetType(Program).Assembly, New Dictionary(Of String, Object) From {{"NumberOfTestWorkers", 0}})
        ' The first argument is a regular expression over test names; with no argument every test
        ' runs.
        Dim filter As TestFilter = If(args.Length > 0, TestFilter.FromXml(TNode.FromXml("<filter><test re=""1"">" & args(0) & "</test></filter>")), TestFilter.Empty)
        Dim result = runner.Run(New Reporter(), filter)
        Console.WriteLine(result.PassCount & " passed, " & result.FailCount & " failed, " & result.SkipCount & " skipped")
        ' Returns 1 when any test failed or none passed, for example when the filter matches
        ' nothing.
        Return If(result.FailCount > 0 OrElse result.PassCount = 0, 1, 0)
    End Function

    Private Class Reporter
        Implements ITestListener

        Public Sub TestStarted(ByVal test As ITest) Implements ITestListener.TestStarted
        End Sub

        Public Sub TestFinished(ByVal result As ITestResult) Implements ITestListener.TestFinished
            ' Suite results are skipped so that only single tests are printed, with the message
            ' and stack trace added when there is a message.
            If result.HasChildren Then Exit Sub
            Out.WriteLine(result.ResultState.Status.ToString().ToUpper() & " " & result.FullName & If(result.Message <> "", ": " & result.Message & vbLf & result.StackTrace, ""))
        End Sub

        Public Sub TestOutput(ByVal output As TestOutput) Implements ITestListener.TestOutput
            Out.Write(output.Text)
        End Sub

        Public Sub SendMessage(ByVal message As TestMessage) Implements ITestListener.SendMessage
        End Sub
    End Class
End Module
