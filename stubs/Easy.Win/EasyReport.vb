' Stand-in for Easy.Win: the report engine's part that the program meets (a plain report window with
' its commands, grid and filter parameters; report definitions are not rebuilt), the filter
' parameter sets, printing and the main menu's events.
Imports Easy.Win.EasyWhere

Namespace Easy.Win.EasyReport

    Public Enum FormShowConstants
        Modal
        Modeless
    End Enum

    Public Enum RetrieveAfterOpenEnum
        None
        Retrieve
    End Enum

    Public Class EasyReport
        Private ReadOnly mEvents As New EventHandler

        Public Property ConnectionMain As EasyDBConnection
        Public Property ConnectionAccount As EasyDBConnection
        Public Property UserID As Integer

        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return mEvents
            End Get
        End Property

        ''' <summary>Opens the report window (titled with the report ID), raises AfterLoad and shows it.</summary>
        Public Sub ShowReport(ByVal reportID As String, ByVal show As FormShowConstants, ByVal retrieve As RetrieveAfterOpenEnum, Optional ByVal a As Object = Nothing, Optional ByVal b As Object = Nothing, Optional ByVal filter As String = "", Optional ByVal c As Object = Nothing, Optional ByVal parameters As ParameterCollection = Nothing)
            Dim form As New ReportForm(reportID, filter, If(parameters, New ParameterCollection), mEvents)
            mEvents.RaiseAfterLoad(form, New EventHandler.LoadEventArgs With {.ReportID = reportID})
            If show = FormShowConstants.Modal Then form.ShowDialog() Else form.Show()
        End Sub

        Public Function Commands(ByVal form As ReportForm) As Commands
            Return form.Commands
        End Function

        Public Function Grid(ByVal form As ReportForm) As EasyGrid
            Return form.Grid
        End Function

        Public Function FilterParameters(ByVal form As ReportForm) As ParameterCollection
            Return form.Parameters
        End Function
    End Class

    ''' <summary>The plain report window: toolbar of commands, the filter and parameters, the grid.</summary>
    Public Class ReportForm
        Inherits Form

        Friend ReadOnly Toolbar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 30}

        Friend Sub New(ByVal reportID As String, ByVal filter As String, ByVal parameters As ParameterCollection, ByVal events As EventHandler)
            Me.ReportID = reportID
            Me.Parameters = parameters
            Text = reportID
            Width = 640
            Height = 420
            StartPosition = FormStartPosition.CenterScreen
            Commands = New Commands(Me, events)
            Grid.Dock = DockStyle.Fill
            Dim info = "条件：" & filter & "  " & String.Join("  ", parameters.Items.Select(Function(p) p.Name & "=" & CStr(p.Descript & "")))
            Controls.Add(Grid)
            Controls.Add(New Label With {.Text = info, .Name = "lblFilter", .Dock = DockStyle.Top})
            Controls.Add(Toolbar)
        End Sub

        Public ReadOnly Property ReportID As String
        Public ReadOnly Property Parameters As ParameterCollection
        Public ReadOnly Property Commands As Commands
        Public ReadOnly Property Grid As New EasyGrid
    End Class

    Public Class Commands
        Private ReadOnly mForm As ReportForm
        Private ReadOnly mEvents As EventHandler
        Private ReadOnly mItems As New Dictionary(Of String, Command)

        Friend Sub New(ByVal form As ReportForm, ByVal events As EventHandler)
            mForm = form
            mEvents = events
            mItems("cmdShowTree") = New Command With {.MenuIndex = 0, .ButtonIndex = 0}
            mItems("cmdPreview") = New Command With {.MenuIndex = 1, .ButtonIndex = 1}
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Command
            Get
                Return mItems(name)
            End Get
        End Property

        ''' <summary>Adds a toolbar button whose click raises CommandClick(ReportID, name).</summary>
        Public Sub AddCommand(ByVal commandType As Integer, ByVal name As String, ByVal caption As String, ByVal menuIndex As Integer, ByVal menuBeginGroup As Boolean, ByVal buttonCaption As String, ByVal toolTipText As String, ByVal buttonIndex As Integer, ByVal buttonBeginGroup As Boolean, ByVal shortcut As Object, ByVal checked As Boolean, ByVal iconIndex As Integer, ByVal image As Image)
            mItems(name) = New Command With {.MenuIndex = menuIndex, .ButtonIndex = buttonIndex}
            Dim button As New Button With {.Name = name, .Text = buttonCaption, .Image = image, .TextImageRelation = TextImageRelation.ImageBeforeText, .AutoSize = True}
            AddHandler button.Click, Sub() mEvents.RaiseCommandClick(mForm, New EventHandler.CommandClickEventArgs With {.ReportID = mForm.ReportID, .CommandName = name})
            mForm.Toolbar.Controls.Add(button)
        End Sub
    End Class

    Public Class Command
        Public Property MenuIndex As Integer
        Public Property ButtonIndex As Integer
    End Class

    Public Class EventHandler
        Public Event AfterLoad(ByVal sender As Object, ByVal e As LoadEventArgs)
        Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)

        Public Sub RaiseAfterLoad(ByVal sender As Object, ByVal e As LoadEventArgs)
            RaiseEvent AfterLoad(sender, e)
        End Sub
        Public Sub RaiseCommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent CommandClick(sender, e)
        End Sub
        Public Sub RaiseOnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnHelpClick(sender, e)
        End Sub
        Public Sub RaiseOnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnAboutClick(sender, e)
        End Sub

        Public Class LoadEventArgs
            Inherits System.EventArgs
            Public Property ReportID As String
        End Class

        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public Property ReportID As String
            Public Property CommandName As String
            Public Property UnDoDefault As Boolean
        End Class
    End Class

End Namespace

Namespace Easy.Win.EasyWhere

    Public Enum ParameterTypeEnum
        Edit
        View
    End Enum

    Public Class EasyWhere
        Private Shared mMain As EasyDBConnection

        Public Property ConnectionMain As EasyDBConnection
            Get
                Return mMain
            End Get
            Set(ByVal value As EasyDBConnection)
                mMain = value
            End Set
        End Property

        Public Property ConnectionAccount As EasyDBConnection
        Public Property UserID As Integer

        ''' <summary>Fills the collection from the named parameter set (t_WhereParameter).</summary>
        Public Sub SetInitParameter(ByVal setName As String, ByVal type As ParameterTypeEnum, ByVal parameters As ParameterCollection)
            For Each r As DataRow In mMain.Query("Select FName,FValue,FDescript from t_WhereParameter Where FSetName=@p0 Order by FIndex", setName).Rows
                parameters.Add(New Parameter With {.Name = CStr(r("FName")), .Value = r("FValue"), .InputValue = r("FValue"), .Descript = r("FDescript")})
            Next
        End Sub
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Value As Object
        Public Property InputValue As Object
        Public Property Descript As Object
    End Class

    Public Class ParameterCollection
        Friend ReadOnly Items As New List(Of Parameter)

        Public Sub Add(ByVal p As Parameter)
            Items.Add(p)
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Parameter
            Get
                Return Items.First(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

End Namespace

Namespace Easy.Win.EasyPrint
    Public Class EasyPrint
        Public Property Connection As EasyDBConnection
        Public Property UserID As Integer
    End Class
End Namespace

Namespace Easy.Win.MainMenu

    Public Class EasyMenu
        Private ReadOnly mEvents As New EventHandler
        Public Property Connection As EasyDBConnection
        Public Property UserID As Integer

        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return mEvents
            End Get
        End Property
    End Class

    Public Class EventHandler
        Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)

        Public Sub RaiseCommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent CommandClick(sender, e)
        End Sub

        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public Property CommandName As String
        End Class
    End Class

End Namespace
