Imports System.Reflection

''' <summary>Starts the program once, the way its users do, on a fresh EasyJXC database.</summary>
<SetUpFixture>
Public Class Start
    Friend Shared MainText As String

    <OneTimeSetUp>
    Public Sub StartProgram()
        Environment.SetEnvironmentVariable("EASYWIN_LOGIN", "admin")
        Using c As New SqlClient.SqlConnection("Data Source=" & Configuration.ConfigurationManager.AppSettings("DBServer") & ";Initial Catalog=master;User ID=sa;Password=sa;Pooling=false")
            c.Open()
            Using cmd As New SqlClient.SqlCommand("DROP DATABASE IF EXISTS EasyJXC WITH (FORCE)", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        UI.Run(AddressOf ModMain.Main, UI.Window(Sub(f)
                                                     MainText = f.Text
                                                     f.Close()
                                                 End Sub))
    End Sub
End Class

''' <summary>Answers the windows that open while a test's action runs, in order.</summary>
Friend Module UI
    Private ReadOnly Answers As New Queue(Of Object)
    Private ReadOnly Handled As New HashSet(Of Form)
    Private ReadOnly Messages As New List(Of String)
    Private WithEvents Clock As New Timer With {.Interval = 50}

    Friend Function Window(ByVal action As Action(Of Form)) As Action(Of Form)
        Return action
    End Function

    ''' <summary>Runs the action; a message box takes the next answer ("Yes", "No", "OK"), any other
    ''' window the next Window(...). Returns the texts of the message boxes.</summary>
    Friend Function Run(ByVal action As Action, ByVal ParamArray answersInOrder As Object()) As List(Of String)
        Messages.Clear()
        Answers.Clear()
        For Each a In answersInOrder
            Answers.Enqueue(a)
        Next
        Clock.Start()
        Try
            action()
        Finally
            Clock.Stop()
        End Try
        Assert.That(Answers.Count, [Is].EqualTo(0), "unanswered; seen: " & String.Join(" | ", Messages))
        Return New List(Of String)(Messages)
    End Function

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso Not Handled.Contains(x))
        If f Is Nothing Then Exit Sub
        Handled.Add(f)
        Dim answer = If(Answers.Count > 0, Answers.Dequeue(), Nothing)
        Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If text IsNot Nothing Then
            Messages.Add(CStr(text.GetValue(f)))
            Dim button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = CStr(If(TypeOf answer Is String, answer, "OK")))
            If button IsNot Nothing Then button.PerformClick() Else f.Close()
        ElseIf TypeOf answer Is Action(Of Form) Then
            ' Run after the tick: a window that the action opens needs the next tick.
            Dim act = CType(answer, Action(Of Form))
            f.BeginInvoke(New MethodInvoker(Sub() act(f)))
        Else
            Messages.Add("unexpected window " & f.Text)
            f.Close()
        End If
    End Sub

    Friend Function Find(Of T As Control)(ByVal parent As Control) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then Return CType(c, T)
            Dim inner = Find(Of T)(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Friend Function ButtonOf(ByVal parent As Control, ByVal text As String) As Button
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text = text Then Return CType(c, Button)
            Dim inner = ButtonOf(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function
End Module

''' <summary>SQL on the program's own connection.</summary>
Friend Module Db
    Friend Sub Sql(ByVal ParamArray statements As String())
        For Each s In statements
            Cnn.Execute(s)
        Next
    End Sub

    Friend Function Value(ByVal sql As String) As Object
        Return Cnn.GetSingleValue(sql)
    End Function
End Module

''' <summary>The base rows the tests' bills refer to, and the menu and bill events they raise.</summary>
Friend Module Fixture
    Friend Sub Seed()
        Sql("insert into Base_Client(FID,FCode,FName,FShortName) values (101,'P1','供应商一','供一'),(102,'C1','客户一','客一'),(103,'P3','供应商三','供三'),(104,'P4','供应商四','供四') on conflict do nothing",
            "update Period set FStartDate='2026-12-01' Where FPeriod='000000'",
            "insert into Base_Storage(FID,FCode,FName) values (201,'S1','一号仓'),(202,'S2','二号仓') on conflict do nothing",
            "insert into Base_Materiel(FID,FCode,FName) values (301,'M1','螺丝'),(302,'M2','螺母'),(303,'M3','垫片'),(305,'M5','弹簧'),(306,'M6','铆钉') on conflict do nothing",
            "insert into Base_Account(FID,FCode,FName) values (401,'A1','现金') on conflict do nothing")
    End Sub

    Friend Sub Menu(ByVal command As String)
        EasyMenu.EventHandler.RaiseCommandClick(Nothing, New Easy.Win.MainMenu.EventHandler.CommandClickEventArgs With {.CommandName = command})
    End Sub

    ''' <summary>A data window of the template with header values given as name, value pairs.</summary>
    Friend Function Bill(ByVal templateID As String, ByVal ParamArray pairs As Object()) As Easy.Win.EasyBill.DataWindow
        Dim dw As New Easy.Win.EasyBill.DataWindow(templateID)
        For i = 0 To pairs.Length - 1 Step 2
            dw.BaseItemValue(CStr(pairs(i))) = pairs(i + 1)
        Next
        Return dw
    End Function

    ''' <summary>Runs the action with day-first dates, as on a machine whose date order differs from the server's.</summary>
    Friend Sub DayFirst(ByVal action As Action)
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            action()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    Friend Function Rows(ByVal grid As Easy.Win.EasyGrid, ByVal col As String) As List(Of Object)
        Return Enumerable.Range(0, grid.Rows.Count).Select(Function(i) grid.Item(i, col)).ToList()
    End Function
End Module
