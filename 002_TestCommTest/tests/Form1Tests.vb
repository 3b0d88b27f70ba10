''' <summary>
''' Drives Form1 entirely through its controls by name: text boxes are set, buttons are clicked, and
''' the status label and button captions are asserted. Each test creates and shows its own form
''' under a distinct source name. When the form targets its own source name, what it sends arrives
''' through the message loop, so those results are awaited with StatusAfterPumping rather than read
''' at once.
''' </summary>
Public Class Form1Tests

    Private Shared Sub Click(f As Form, name As String)
        ' An exception is raised if no control has that name or the control is not a Button.
        CType(f.Controls(name), Button).PerformClick()
    End Sub

    ' Runs the message loop until the status line reads the text, for a few seconds at most.
    Private Shared Function StatusAfterPumping(f As Form, text As String) As String
        Dim clock As Stopwatch = Stopwatch.StartNew()
        ' Stops at a match or after more than five seconds; on timeout the current text is
        ' returned, so the failed assertion shows what the label actually read.
        Do Until f.Controls("lblStatus").Text = text OrElse clock.Elapsed.TotalSeconds > 5
            Application.DoEvents()
        Loop
        Return f.Controls("lblStatus").Text
    End Function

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

    <Fact>
    Public Sub SendsDataAndCodesToItsOwnSourceName()
        Dim f As New TestCommTest.Form1
        f.Show()
        f.Controls("tbSourceName").Text = "VbSelf"
        Click(f, "btnStartStop")
        Application.DoEvents()

        ' A name that no running window uses must fail to become a target.
        f.Controls("tbTargetName").Text = "VbNoSuchWindow"
        Click(f, "btnTarget")
        Assert.Equal("ERROR: Could not set target.", f.Controls("lblStatus").Text)
        ' Targeting its own source name makes the form both sender and receiver.
        f.Controls("tbTargetName").Text = "VbSelf"
        Click(f, "btnTarget")
        Assert.Equal("Target set.", f.Controls("lblStatus").Text)

        ' Non-ASCII characters check that the text arrives unchanged.
        f.Controls("tbDataString").Text = "Grüße"
        Click(f, "btnSendData")
        Assert.Equal("Data received: Grüße", StatusAfterPumping(f, "Data received: Grüße"))
        ' Non-numeric input is rejected with an error status.
        f.Controls("tbCommandCode").Text = "abc"
        Click(f, "btnSendCode")
        Assert.Equal("ERROR: Enter valid command code.", f.Controls("lblStatus").Text)
        f.Controls("tbCommandCode").Text = "5"
        Click(f, "btnSendCode")
        Assert.Equal("Command received: 5", StatusAfterPumping(f, "Command received: 5"))
    End Sub

    <Fact>
    Public Sub StopsStartsAgainAndCloses()
        Dim f As New TestCommTest.Form1
        f.Show()
        f.Controls("tbSourceName").Text = "VbStop"
        Click(f, "btnStartStop")
        ' Clicking again on the same button stops, and its caption returns to Start.
        Click(f, "btnStartStop")
        Assert.Equal("Stopped.", f.Controls("lblStatus").Text)
        Assert.Equal("Start", f.Controls("btnStartStop").Text)
        Click(f, "btnStartStop")
        Assert.Equal("Started.", f.Controls("lblStatus").Text)
        f.Close()
        ' Closing the form must also dispose it.
        Assert.True(f.IsDisposed)
    End Sub

End Class
