Imports System.Reflection

''' <summary>
''' Starts the program its own way (ModMain.Main, logged in without typing) and, while the main window
''' is open, raises the framework event that the input file names, answers the message boxes with the
''' file's answers, prints what the handler did, then closes the main window.
''' Input lines: "event EasyBill AfterCheck1" (EasyBill, EasyBase, EasyReport, EasyUser), "template X"
''' (bill template or report ID), "bill N", "arg Name=Value" (event argument), "header Name=Value",
''' "row Name=Value;Name=Value" (grid rows), "current N" (the report's selected row),
''' "filter @startDate=2026-12-01" (report filter), "answers Yes,OK".
''' </summary>
Module Example
    ''' <summary>
    ''' Each kept line as {keyword, rest}, split at the first space: "arg Name=Value" gives {"arg",
    ''' "Name=Value"}.
    ''' </summary>
    Private ReadOnly Lines As New List(Of String())
    Private ReadOnly Answers As New Queue(Of String)
    ''' <summary>
    ''' Polls every 100 ms, first for a visible frmMain, then for each window opened later.
    ''' </summary>
    Private WithEvents Clock As New Timer With {.Interval = 100}
    Private Started As Boolean

    Sub Main(ByVal args As String())
        For Each line In IO.File.ReadAllLines(args(0))
            If line.Trim() = "" OrElse line.StartsWith("#") Then Continue For
            ' A line with no space gives p = -1, and Substring(0, -1) throws.
            Dim p = line.IndexOf(" "c)
            Lines.Add({line.Substring(0, p), line.Substring(p + 1).Trim()})
        Next
        ' Only the last "answers" line counts; "Yes,,OK" queues Yes then OK.
        For Each a In Setting("answers").Split(","c).Where(Function(x) x <> "")
            Answers.Enqueue(a.Trim())
        Next
        ' An unset variable gives Nothing, which equals "" here, so unset or empty both default to
        ' admin.
        If Environment.GetEnvironmentVariable("EASYWIN_LOGIN") = "" Then Environment.SetEnvironmentVariable("EASYWIN_LOGIN", "admin")
        ' The clock has to be running before ModMain.Main is entered, because Clock_Tick is what
        ' notices frmMain and starts the run.
        Clock.Start()
        ModMain.Main()
    End Sub

    Private Function Setting(ByVal key As String) As String
        ' The last line with the key wins; a missing key gives "".
        Return If(Lines.LastOrDefault(Function(l) l(0) = key)?(1), "")
    End Function

    Private Function Pairs(ByVal key As String) As IEnumerable(Of String())
        ' Split at the first "=" only: "a=b=c" gives {"a", "b=c"}.
        Return Lines.Where(Function(l) l(0) = key).Select(Function(l) l(1).Split({"="c}, 2))
    End Function

    Private Function Parse(ByVal text As String) As Object
        Dim d As Date, n As Double
        If Date.TryParseExact(text, "yyyy-MM-dd", Nothing, Globalization.DateTimeStyles.None, d) Then Return d
        ' "12" becomes Integer 12, "12.5" and "3e10" stay Double; "1,000" fails NumberStyles.Float
        ' and stays text.
        If Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, n) Then Return If(n = Math.Floor(n) AndAlso Math.Abs(n) < Integer.MaxValue, CObj(CInt(n)), n)
        Return text
    End Function

    Private Sub Fill(ByVal grid As Easy.Win.EasyGrid)
        For Each line In Lines.Where(Function(l) l(0) = "row")
            Dim row = grid.Rows.Add()
            For Each cell In line(1).Split(";"c).Select(Function(c) c.Split({"="c}, 2))
                row(cell(0)) = Parse(cell(1))
            Next
        Next
    End Sub

    Private Sub Print(ByVal title As String, ByVal grid As Easy.Win.EasyGrid)
        Console.WriteLine(title)
        For i = 0 To grid.Rows.Count - 1
            Dim row = i
            ' & "" prints a Nothing cell as empty.
            Console.WriteLine("  row " & i & ": " & String.Join("; ", GridNames(grid).Select(Function(n) n & "=" & CStr(grid.Item(row, n) & ""))))
        Next
    End Sub

    Private Function GridNames(ByVal grid As Easy.Win.EasyGrid) As IEnumerable(Of String)
        ' Names from the "row" lines, then the fixed money and number fields, once each, kept only
        ' where the grid has that column.
        Return Lines.Where(Function(l) l(0) = "row").SelectMany(Function(l) l(1).Split(";"c).Select(Function(c) c.Split("="c)(0))).Concat({"FMoney", "FAccountNumber", "FAccountMoney", "FStockNumber", "FStockMoney", "FNumber"}).Distinct().Where(Function(n) grid.Cols.IndexOf(n, True) >= 0)
    End Function

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        If Not Started AndAlso ModMain.frmMain IsNot Nothing AndAlso ModMain.frmMain.Visible Then
            Started = True
            ' BeginInvoke lets this tick return first; any modal window the event opens pumps
            ' messages, so later ticks can still answer it.
            ModMain.frmMain.BeginInvoke(New MethodInvoker(AddressOf RaiseTheEvent))
            Exit Sub
        End If
        ' Tag marks a handled window, so each is answered once.
        Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x IsNot ModMain.frmMain AndAlso x.Tag Is Nothing)
        If f Is Nothing Then Exit Sub
        f.Tag = "seen"
        ' A form with a private msgbox_text field counts as a message box; once the queue is empty
        ' it gets "OK".
        Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If text IsNot Nothing Then
            Dim answer = If(Answers.Count > 0, Answers.Dequeue(), "OK")
            Console.WriteLine("MsgBox: " & CStr(text.GetValue(f)) & " -> " & answer)
            ' "&" is ignored, so "&Yes" matches Yes; no match closes the box.
            Dim button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = answer)
            If button IsNot Nothing Then button.PerformClick() Else f.Close()
        ElseIf TypeOf f Is Easy.Win.EasyReport.ReportForm Then
            f.BeginInvoke(New MethodInvoker(Sub() ReportShown(CType(f, Easy.Win.EasyReport.ReportForm))))
        Else
            Console.WriteLine("Window: " & f.Text & String.Concat(f.Controls.OfType(Of Label)().Select(Function(l) " | " & l.Text)))
            Dim ok = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.StartsWith("确定"))
            If ok IsNot Nothing Then ok.PerformClick() Else f.Close()
        End If
    End Sub

    Private Sub ReportShown(ByVal form As Easy.Win.EasyReport.ReportForm)
        Dim grid = EasyReport.Grid(form)
        ' Only the "template" report is filled and gets its command; any other report is logged,
        ' and both are closed.
        If form.ReportID = Setting("template") Then
            Fill(grid)
            ' A missing "current" gives Val("") = 0.
            grid.Row = CInt(Val(Setting("current")))
            EasyReport.EventHandler.RaiseCommandClick(form, New Easy.Win.EasyReport.EventHandler.CommandClickEventArgs With {.ReportID = form.ReportID, .CommandName = If(Pairs("arg").FirstOrDefault(Function(p) p(0) = "CommandName")?(1), "cmdShowDetail")})
        Else
            ' Another report needs a control named lblFilter, or Controls returns Nothing and
            ' .Text throws.
            Console.WriteLine("Report opened: " & form.ReportID & " | " & form.Controls("lblFilter").Text)
        End If
        form.Close()
    End Sub

    Private Sub RaiseTheEvent()
        Try
            Dim ev = Setting("event").Split(" "c)
            ' The report's command is raised later by ReportShown, once the clock sees the opened
            ' report form.
            If ev(0) = "EasyReport" AndAlso ev(1) = "CommandClick" Then
                Dim parameters As New Easy.Win.EasyWhere.ParameterCollection
                For Each p In Pairs("filter")
                    parameters.Add(New Easy.Win.EasyWhere.Parameter With {.Name = p(0), .Value = Parse(p(1)), .InputValue = Parse(p(1)), .Descript = p(1)})
                Next
                EasyReport.ShowReport(Setting("template"), Easy.Win.EasyReport.FormShowConstants.Modal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.None, , , , , parameters)
            Else
                ' Choose is 1-based, hence +1; an unknown name gives Choose(0, ...) = Nothing and
                ' the next line throws into the Catch.
                Dim part As Object = Choose(Array.IndexOf({"EasyBill", "EasyBase", "EasyReport", "EasyUser"}, ev(0)) + 1, EasyBill, EasyBase, EasyReport, EasyUser)
                Dim handler = part.EventHandler
                ' "AfterCheck1" finds RaiseAfterCheck1; its second parameter's type is the args
                ' class, built with its parameterless constructor.
                Dim raiser = CType(handler, Object).GetType().GetMethod("Raise" & ev(1))
                Dim e = Activator.CreateInstance(raiser.GetParameters()(1).ParameterType)
                Dim dw As New Easy.Win.EasyBill.DataWindow(Setting("template"))
                For Each p In Pairs("header")
                    dw.BaseItemValue(p(0)) = Parse(p(1))
                Next
                Fill(dw.Grid)
                ' Val makes a missing or non-numeric "bill" 0.
                Dim values As New Dictionary(Of String, Object) From {{"TemplateID", Setting("template")}, {"BillID", CInt(Val(Setting("bill")))}, {"DataWindow", dw}, {"Grid", dw.Grid}}
                For Each p In Pairs("arg")
                    Dim text = e.GetType().GetProperty(p(0))?.PropertyType Is GetType(String)
                    ' Col names a column and becomes its index in dw.Grid; String properties keep
                    ' the raw text, so "001" is not turned into 1; arg lines override the defaults
                    ' above.
                    values(p(0)) = If(p(0) = "Col", CObj(dw.Grid.Cols.IndexOf(p(1), True)), If(text, p(1), Parse(p(1))))
                Next
                For Each v In values
                    Dim prop = e.GetType().GetProperty(v.Key)
                    ' Keys with no writable property on e are skipped.
                    If prop IsNot Nothing AndAlso prop.CanWrite Then prop.SetValue(e, v.Value)
                Next
                raiser.Invoke(handler, {Nothing, e})
                ' Only flags this args type has are printed.
                For Each name In {"Cancel", "UnDoDefault", "ManualCheckRelationData"}
                    If e.GetType().GetProperty(name) IsNot Nothing Then Console.WriteLine(name & ": " & CallByName(e, name, CallType.Get))
                Next
                If e.GetType().GetProperty("DataEditor") IsNot Nothing Then Console.WriteLine("FName_Spell: " & e.DataEditor.ItemValue("FName_Spell"))
                If Setting("template") <> "" Then
                    For Each name In Pairs("header").Select(Function(p) p(0)).Concat({"FMoney", "FLessAbleMoney"}).Distinct()
                        Console.WriteLine("header " & name & "=" & CStr(dw.BaseItemValue(name) & ""))
                    Next
                    Print("grid:", dw.Grid)
                End If
            End If
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.ToString())
        Finally
            ' Runs after success and error alike.
            ModMain.frmMain.Close()
        End Try
    End Sub
End Module
