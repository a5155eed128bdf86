''' <summary>The start through Main, and the script globals.</summary>
Public Class StartTests

    <Test>
    Public Sub MainInstallsTheDatabaseLogsInAndOpensTheMainWindow()
        ' The test expects startup to have already run. It checks the state startup leaves behind:
        ' the program title, a Period row '000000' with a start date, one shared connection and
        ' user 1.
        Assert.That(Start.MainText, [Is].EqualTo("中易通用进销存管理系统"))
        Assert.That(Value("Select FStartDate from Period Where FPeriod='000000'"), [Is].Not.Null)
        Assert.That(Cnn, [Is].SameAs(CnnAccount))
        Assert.That(EasyBill.ConnectionMain, [Is].SameAs(Cnn))
        Assert.That(UserID, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub StartScriptGetsTheNineGlobals()
        Dim engine = EasyUser.ScriptEngine
        ' EquivalentTo ignores order but not count, so the engine must expose exactly these nine
        ' globals and no others.
        Assert.That(engine.GlobalObjects.Keys, [Is].EquivalentTo({"Cnn", "CnnAccount", "EasyBase", "EasyUser", "EasyFc", "EasyBill", "EasyReport", "EasyWhere", "EasyPrint"}))
        ' The script's "Cnn" global must be the same object that EasyUser holds as its connection.
        Assert.That(engine.GlobalObjects("Cnn"), [Is].SameAs(EasyUser.Connection))
        Assert.That(engine.AppName, [Is].Not.Empty)
    End Sub
End Class
