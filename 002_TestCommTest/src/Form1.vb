' Drives a Communicator from a test form. The user starts it under a source name, picks a target,
' then sends either a text string or an integer command code. Incoming data or commands raised by
' the Communicator are shown in the status label. Each action first rejects an empty text box,
' then reports the Boolean result of the Communicator call in lblStatus, repainting it at once.
Imports TestComm

Public Class Form1

    Private WithEvents c As New Communicator
    ''' <summary>
    ''' Tracks whether Startup has been called, so the single button alternates between Startup and
    ''' Shutdown and relabels itself to match.
    ''' </summary>
    Dim bStarted As Boolean = False

    Private Sub btnStartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartStop.Click

        If Not bStarted Then

            Dim sSourceName As String

            sSourceName = tbSourceName.Text()

            ' An empty source name exits before Startup and leaves bStarted False, so the next
            ' click tries to start again.
            If sSourceName = "" Then
                lblStatus.Text = "ERROR: Enter valid source name."
                lblStatus.Refresh()
                Exit Sub
            End If

            c.Startup(sSourceName)
            lblStatus.Text = "Started."
            lblStatus.Refresh()
            btnStartStop.Text = "Stop"
            bStarted = True

        Else

            c.Shutdown()
            lblStatus.Text = "Stopped."
            lblStatus.Refresh()
            btnStartStop.Text = "Start"
            bStarted = False

        End If

    End Sub

    Private Sub btnTarget_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTarget.Click

        Dim sTargetName As String = tbTargetName.Text()

        If sTargetName = "" Then
            lblStatus.Text = "ERROR: Enter valid target name."
            lblStatus.Refresh()
            Exit Sub
        End If

        Dim b As Boolean = c.SetTargetName(sTargetName)

        If b Then
            lblStatus.Text = "Target set."
        Else
            lblStatus.Text = "ERROR: Could not set target."
        End If

        lblStatus.Refresh()

    End Sub

    Private Sub btnSendData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendData.Click

        Dim sData As String = tbDataString.Text()

        If sData = "" Then
            lblStatus.Text = "ERROR: No data string entered."
            lblStatus.Refresh()
            Exit Sub
        End If

        Dim b As Boolean = c.SendData(sData)

        If b Then
            lblStatus.Text = "Message sent."
        Else
            lblStatus.Text = "ERROR: Could not send message."
        End If

        lblStatus.Refresh()

    End Sub

    Private Sub btnSendCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendCode.Click

        Dim sCommandCode As String = tbCommandCode.Text()
        Dim CommandCode As Integer

        If sCommandCode = "" Then
            lblStatus.Text = "ERROR: No command code entered."
            lblStatus.Refresh()
            Exit Sub
        End If

        ' CInt throws on non-numeric text such as "abc", which is caught and reported here. Text
        ' like "7" yields 7, and a decimal like "2.5" is rounded to 2 by CInt's banker's rounding.
        Try
            CommandCode = CInt(sCommandCode)
        Catch ex As Exception
            lblStatus.Text = "ERROR: Enter valid command code."
            lblStatus.Refresh()
            Exit Sub
        End Try

        Dim b As Boolean = c.SendCommand(CommandCode)

        If b Then
            lblStatus.Text = "Message sent."
        Else
            lblStatus.Text = "ERROR: Could not send message."
        End If

        lblStatus.Refresh()

    End Sub

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Shutdown is called on every close, whether or not bStarted is True.
        c.Shutdown()

    End Sub

    Private Sub c_DataReceived(ByVal DataString As String) Handles c.DataReceived

        ' The received string is appended as it is, so an empty string shows only the prefix.
        lblStatus.Text = "Data received: " & DataString
        lblStatus.Refresh()

    End Sub

    Private Sub c_CommandReceived(ByVal CommandCode As Integer) Handles c.CommandReceived

        lblStatus.Text = "Command received: " & CommandCode
        lblStatus.Refresh()

    End Sub

End Class
