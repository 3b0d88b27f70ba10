Public Class Form1Tests

    Private Shared Sub Click(f As Form, name As String)
        CType(f.Controls(name), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub StartNeedsSourceName()
        Dim f As New TestCommTest.Form1
        f.Show()
        Click(f, "btnStartStop")
        Assert.Equal("ERROR: Enter valid source name.", f.Controls("lblStatus").Text)
        f.Controls("tbSourceName").Text = "VbStart"
        Click(f, "btnStartStop")
        Assert.Equal("Started.", f.Controls("lblStatus").Text)
        Assert.Equal("Stop", f.Controls("btnStartStop").Text)
    End Sub

End Class
