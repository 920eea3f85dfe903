Imports System.Windows.Forms

''' <summary>Start behind the login, Cancel at the login, Connect and Disconnect.</summary>
Public Class StartTests
    <Fact>
    Public Sub StartShowsMainWindowBehindLogin()
        Dim f = App.Start()
        ' The window title must be a single word followed by a three-part version in brackets, for
        ' example "Tool (Version 1.2.3)".
        Assert.Matches("^\S+ \(Version \d+\.\d+\.\d+\)$", App.Ui(Function() f.Text))
        Assert.Contains("SYRILIA SHARE2", App.Ui(Function() f.cbxDevice.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToList()))
    End Sub

    <Fact>
    Public Sub CancelAtLoginEndsTheProgram()
        App.Password = Nothing
        Try
            ' Join waits up to 60 seconds for the program to finish. A false result fails the test
            ' with the given message.
            Assert.True(App.RunProgram(Sub(f)
                                       End Sub).Join(60000), "the program did not end")
        Finally
            ' Finally restores the password even if the assertion fails, so later tests can log in
            ' again.
            App.Password = USB3Debugger.FrmMain.SOFT_PW
        End Try
    End Sub

    <Fact>
    Public Sub ConnectAndDisconnect()
        Dim f = App.Connected()
        Assert.True(App.Ui(Function() f.btnGetFX3Register.Enabled))
        App.Click(f.btnDisconnect)
        Assert.Equal("Not connected!", App.Ui(Function() f.lblVendorPRoductID.Text))
        Assert.False(App.Ui(Function() f.btnGetFX3Register.Enabled))
        ' Reconnects, so the test ends in the connected state it started from.
        App.Connected()
    End Sub
End Class
