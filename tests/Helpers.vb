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
            CType(answer, Action(Of Form))(f)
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
