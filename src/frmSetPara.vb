''' <summary>
''' Loads the start date of period '000000', the PeriodDay value and two EasyUser public flags into
''' the form; OK writes the first two back through parameterized updates, saves the flags as "1" or
''' "0" and closes with DialogResult OK.
''' </summary>
Public Class frmSetPara

    Private Sub frmSetPara_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Me.txtStartDate.Value = Cnn.GetSingleValue("Select FStartDate from Period Where FPeriod='000000'")
        ' Appending "" turns a missing value into "", which Val reads as 0.
        Me.txtPeriodDay.Value = Val(Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='PeriodDay'") & "")
        ' When nothing was saved, allow defaults to on and prompt to off.
        Me.chkAllow.Checked = EasyUser.ReadPublicValue("Allow负库存", "1") = "1"
        Me.chkPrompt.Checked = EasyUser.ReadPublicValue("PromptFor负库存", "0") = "1"
    End Sub

    Private Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        Dim cmd As New SqlClient.SqlCommand(sql, Cnn.Connection)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Execute("Update Period set FStartDate=@p0 Where FPeriod='000000'", Me.txtStartDate.Value.Date)
        Execute("Update t_r_syspara set FValue=@p0 Where FKey='PeriodDay'", CStr(Me.txtPeriodDay.Value))
        EasyUser.SavePublicValue("Allow负库存", IIf(Me.chkAllow.Checked, "1", "0"))
        EasyUser.SavePublicValue("PromptFor负库存", IIf(Me.chkPrompt.Checked, "1", "0"))
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
