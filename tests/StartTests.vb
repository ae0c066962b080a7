Imports 瞬札オークション

Public Class StartTests
    Inherits WindowTest

    <Fact>
    Public Sub SettingsAreKeptAcrossACloseAndAStart()
        Open()
        Assert.Equal("札オークション2.40", Form.Text)
        Form.UserId.Text = "buyer1"
        Form.Passwd.Text = "pass word!"
        Form.AucId.Text = "a100000001"
        Form.MaxMoney.Text = "1500"
        Form.BeforeTime.Text = "10"
        Form.Quanchk.Checked = True
        Form.SetBounds(31, 42, 900, 600)
        Form.Close()
        Dim saved As String = IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "setting.ini"))
        Assert.Contains("[UserID]=buyer1", saved)
        Assert.DoesNotContain("pass word!", saved)

        Open()
        Assert.Equal({"buyer1", "pass word!", "a100000001", "1500", "10"}, {Form.UserId.Text, Form.Passwd.Text, Form.AucId.Text, Form.MaxMoney.Text, Form.BeforeTime.Text})
        Assert.True(Form.Quanchk.Checked)
        Assert.Equal(New Drawing.Rectangle(31, 42, 900, 600), Form.Bounds)
        Assert.Equal("札オークション2.40", Form.Text)
    End Sub
End Class
