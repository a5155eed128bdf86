''' <summary>
''' Skins the About box and fills its labels with EasyUser's program name and version.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Me.lblName.Text = EasyUser.ProgramName
        Me.lblVersion.Text = "版本：" & EasyUser.ProgramVersion
    End Sub
End Class
