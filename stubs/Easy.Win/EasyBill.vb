' Stand-in for Easy.Win: the bill engine's part that the program's handlers meet (data window,
' grid filling, custom data, the bill events). No bill engine is rebuilt.
Namespace Easy.Win.EasyBill

    Public Enum OperateModeEnum
        DateQuery
        DateEdit
    End Enum

    Public Class EasyBill
        ''' <summary>The main connection, also for the controls and windows of this part.</summary>
        Friend Shared Main As EasyDBConnection
        Private ReadOnly mEvents As New EventHandler

        Public Property ConnectionMain As EasyDBConnection
            Get
                Return Main
            End Get
            Set(ByVal value As EasyDBConnection)
                Main = value
            End Set
        End Property

        Public Property ConnectionAccount As EasyDBConnection
        Public Property UserID As Integer
        Public Property BatchProcessing As Boolean

        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return mEvents
            End Get
        End Property

        ''' <summary>Appends the table's rows to the grid, matching columns by name.</summary>
        Public Sub FillGrid(ByVal grid As EasyGrid, ByVal table As DataTable, ByVal colMap As Object, ByVal append As Boolean, ByVal a As Boolean, ByVal b As Boolean, ByVal c As Boolean)
            grid.AppendTable(table)
        End Sub

        ''' <summary>Runs the named custom data query (t_CustomData) with the filter, lets the user
        ''' confirm the rows and returns them; Nothing on cancel.</summary>
        Public Function SelCustomData(ByVal name As String, ByVal filter As String, ByVal a As Object, ByVal b As Object, ByVal c As Object, ByVal multiSelect As Boolean) As DataTable
            Dim sql = CStr(Main.Query("Select FSQL from t_CustomData Where FName=@p0", name).Rows(0)(0))
            Dim dt = Main.GetDataTable("Select * from (" & sql & ") a" & If(filter <> "", " Where " & filter, ""))
            Using f As New Form With {.Text = name, .Width = 600, .Height = 400, .StartPosition = FormStartPosition.CenterScreen}
                Dim view As New DataGridView With {.Dock = DockStyle.Fill, .DataSource = dt, .ReadOnly = True}
                Dim ok As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
                Dim cancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
                f.Controls.AddRange({view, ok, cancel})
                If f.ShowDialog() <> DialogResult.OK Then Return Nothing
            End Using
            Return dt
        End Function

        Private mStatus As String

        Public WriteOnly Property StatusBarStatusText(ByVal sender As Object) As String
            Set(ByVal value As String)
                mStatus = value
            End Set
        End Property
    End Class

    ''' <summary>A bill's header values and its grid.</summary>
    Public Class DataWindow
        Private ReadOnly mValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal templateID As String)
            Me.TemplateID = templateID
        End Sub

        Public ReadOnly Property TemplateID As String
        Public ReadOnly Property Grid As New EasyGrid

        Public Property BaseItemValue(ByVal name As String) As Object
            Get
                Dim v As Object = Nothing
                mValues.TryGetValue(name, v)
                Return v
            End Get
            Set(ByVal value As Object)
                mValues(name) = value
            End Set
        End Property

        ''' <summary>The editor of a header field; Nothing unless the template has that field (t_m_ctl_base).</summary>
        Public Function BaseItemEditor(ByVal name As String) As Object
            If EasyBill.Main.Query("Select 1 from t_m_ctl_base Where FTemplateID=@p0 And FFieldName=@p1", TemplateID, name).Rows.Count = 0 Then Return Nothing
            Return New TextBox With {.Name = name, .Text = CStr(BaseItemValue(name) & "")}
        End Function
    End Class

    Public Class EventHandler
        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event BaseItemValueChanged(ByVal sender As Object, ByVal e As BaseItemValueChangedEventArgs)
        Public Event BaseItemBeforeValueChanged(ByVal sender As Object, ByVal e As BaseItemBeforeValueChangedEventArgs)
        Public Event GridItemChanged(ByVal sender As Object, ByVal e As GridItemChangedEventArgs)
        Public Event SetCommandState(ByVal sender As Object, ByVal e As SetCommandStateEventArgs)
        Public Event BeforeSave(ByVal sender As Object, ByVal e As BeforeSaveEventArgs)
        Public Event BeforeEdit(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event BeforeCheck1(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event AfterCheck1(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event BeforeUnCheck1(ByVal sender As Object, ByVal e As BeforeUnCheckEventArgs)
        Public Event AfterUnCheck1(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event BeforeDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event AfterDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event BeforeUnDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event AfterUnDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event BeforeDelete(ByVal sender As Object, ByVal e As BeforeDeleteEventArgs)
        Public Event AfterDelete(ByVal sender As Object, ByVal e As CancelEventArgs)

        Public Sub RaiseOnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnHelpClick(sender, e)
        End Sub
        Public Sub RaiseOnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnAboutClick(sender, e)
        End Sub
        Public Sub RaiseCommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent CommandClick(sender, e)
        End Sub
        Public Sub RaiseBaseItemValueChanged(ByVal sender As Object, ByVal e As BaseItemValueChangedEventArgs)
            RaiseEvent BaseItemValueChanged(sender, e)
        End Sub
        Public Sub RaiseBaseItemBeforeValueChanged(ByVal sender As Object, ByVal e As BaseItemBeforeValueChangedEventArgs)
            RaiseEvent BaseItemBeforeValueChanged(sender, e)
        End Sub
        Public Sub RaiseGridItemChanged(ByVal sender As Object, ByVal e As GridItemChangedEventArgs)
            RaiseEvent GridItemChanged(sender, e)
        End Sub
        Public Sub RaiseSetCommandState(ByVal sender As Object, ByVal e As SetCommandStateEventArgs)
            RaiseEvent SetCommandState(sender, e)
        End Sub
        Public Sub RaiseBeforeSave(ByVal sender As Object, ByVal e As BeforeSaveEventArgs)
            RaiseEvent BeforeSave(sender, e)
        End Sub
        Public Sub RaiseBeforeEdit(ByVal sender As Object, ByVal e As CancelEventArgs)
            RaiseEvent BeforeEdit(sender, e)
        End Sub
        Public Sub RaiseBeforeCheck1(ByVal sender As Object, ByVal e As CancelEventArgs)
            RaiseEvent BeforeCheck1(sender, e)
        End Sub
        Public Sub RaiseAfterCheck1(ByVal sender As Object, ByVal e As CancelEventArgs)
            RaiseEvent AfterCheck1(sender, e)
        End Sub
        Public Sub RaiseBeforeUnCheck1(ByVal sender As Object, ByVal e As BeforeUnCheckEventArgs)
            RaiseEvent BeforeUnCheck1(sender, e)
        End Sub
        Public Sub RaiseAfterUnCheck1(ByVal sender As Object, ByVal e As CancelEventArgs)
            RaiseEvent AfterUnCheck1(sender, e)
        End Sub
        Public Sub RaiseBeforeDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
            RaiseEvent BeforeDisable(sender, e)
        End Sub
        Public Sub RaiseAfterDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
            RaiseEvent AfterDisable(sender, e)
        End Sub
        Public Sub RaiseBeforeUnDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
            RaiseEvent BeforeUnDisable(sender, e)
        End Sub
        Public Sub RaiseAfterUnDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
            RaiseEvent AfterUnDisable(sender, e)
        End Sub
        Public Sub RaiseBeforeDelete(ByVal sender As Object, ByVal e As BeforeDeleteEventArgs)
            RaiseEvent BeforeDelete(sender, e)
        End Sub
        Public Sub RaiseAfterDelete(ByVal sender As Object, ByVal e As CancelEventArgs)
            RaiseEvent AfterDelete(sender, e)
        End Sub

        ''' <summary>What every bill event carries: the template, the bill and its data window.</summary>
        Public Class BillEventArgs
            Inherits System.EventArgs
            Public Property TemplateID As String
            Public Property BillID As Integer
            Public Property DataWindow As DataWindow
        End Class

        Public Class CommandClickEventArgs
            Inherits BillEventArgs
            Public Property CommandName As String
            Public Property UnDoDefault As Boolean
        End Class

        Public Class BaseItemValueChangedEventArgs
            Inherits BillEventArgs
            Public Property Name As String
        End Class

        Public Class CancelEventArgs
            Inherits BillEventArgs
            Public Property Cancel As Boolean
        End Class

        Public Class BaseItemBeforeValueChangedEventArgs
            Inherits CancelEventArgs
            Public Property Name As String
            Public Property NewValue As Object
        End Class

        Public Class BeforeSaveEventArgs
            Inherits CancelEventArgs
        End Class

        Public Class BeforeUnCheckEventArgs
            Inherits CancelEventArgs
            Public Property ManualCheckRelationData As Boolean
        End Class

        Public Class BeforeDeleteEventArgs
            Inherits CancelEventArgs
            Public Property ManualCheckRelationData As Boolean
        End Class

        Public Class GridItemChangedEventArgs
            Inherits BillEventArgs
            Public Property Grid As EasyGrid
            Public Property Row As Integer
            Public Property Col As Integer
            Public Property NewValue As Object
        End Class

        Public Class SetCommandStateEventArgs
            Inherits BillEventArgs
            Public Property OperateMode As OperateModeEnum
            Public ReadOnly Property Commands As New CommandCollection
        End Class

        Public Class CommandCollection
            Private ReadOnly mItems As New Dictionary(Of String, Command)

            Default Public ReadOnly Property Item(ByVal name As String) As Command
                Get
                    If Not mItems.ContainsKey(name) Then mItems(name) = New Command
                    Return mItems(name)
                End Get
            End Property
        End Class

        Public Class Command
            Public Property Enabled As Boolean = True
        End Class
    End Class

End Namespace
