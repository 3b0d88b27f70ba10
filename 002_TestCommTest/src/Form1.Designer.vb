<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbSourceName = New System.Windows.Forms.TextBox()
        Me.tbTargetName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbDataString = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnStartStop = New System.Windows.Forms.Button()
        Me.btnTarget = New System.Windows.Forms.Button()
        Me.btnSendData = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnSendCode = New System.Windows.Forms.Button()
        Me.tbCommandCode = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Source Name:"
        '
        'tbSourceName
        '
        Me.tbSourceName.Location = New System.Drawing.Point(106, 30)
        Me.tbSourceName.Name = "tbSourceName"
        Me.tbSourceName.Size = New System.Drawing.Size(121, 20)
        Me.tbSourceName.TabIndex = 0
        '
        'tbTargetName
        '
        Me.tbTargetName.Location = New System.Drawing.Point(106, 58)
        Me.tbTargetName.Name = "tbTargetName"
        Me.tbTargetName.Size = New System.Drawing.Size(121, 20)
        Me.tbTargetName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Target Name:"
        '
        'tbDataString
        '
        Me.tbDataString.Location = New System.Drawing.Point(106, 89)
        Me.tbDataString.Name = "tbDataString"
        Me.tbDataString.Size = New System.Drawing.Size(121, 20)
        Me.tbDataString.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Data String:"
        '
        'btnStartStop
        '
        Me.btnStartStop.Location = New System.Drawing.Point(13, 161)
        Me.btnStartStop.Name = "btnStartStop"
        Me.btnStartStop.Size = New System.Drawing.Size(75, 23)
        Me.btnStartStop.TabIndex = 4
        Me.btnStartStop.Text = "Start"
        Me.btnStartStop.UseVisualStyleBackColor = True
        '
        'btnTarget
        '
        Me.btnTarget.Location = New System.Drawing.Point(94, 161)
        Me.btnTarget.Name = "btnTarget"
        Me.btnTarget.Size = New System.Drawing.Size(75, 23)
        Me.btnTarget.TabIndex = 5
        Me.btnTarget.Text = "Set Target"
        Me.btnTarget.UseVisualStyleBackColor = True
        '
        'btnSendData
        '
        Me.btnSendData.Location = New System.Drawing.Point(175, 161)
        Me.btnSendData.Name = "btnSendData"
        Me.btnSendData.Size = New System.Drawing.Size(75, 23)
        Me.btnSendData.TabIndex = 6
        Me.btnSendData.Text = "Send Data"
        Me.btnSendData.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(14, 9)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(22, 13)
        Me.lblStatus.TabIndex = 12
        Me.lblStatus.Text = "OK"
        '
        'btnSendCode
        '
        Me.btnSendCode.Location = New System.Drawing.Point(256, 161)
        Me.btnSendCode.Name = "btnSendCode"
        Me.btnSendCode.Size = New System.Drawing.Size(75, 23)
        Me.btnSendCode.TabIndex = 7
        Me.btnSendCode.Text = "Send Code"
        Me.btnSendCode.UseVisualStyleBackColor = True
        '
        'tbCommandCode
        '
        Me.tbCommandCode.Location = New System.Drawing.Point(106, 118)
        Me.tbCommandCode.Name = "tbCommandCode"
        Me.tbCommandCode.Size = New System.Drawing.Size(121, 20)
        Me.tbCommandCode.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 121)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Command:"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 196)
        Me.Controls.Add(Me.tbCommandCode)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnSendCode)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnSendData)
        Me.Controls.Add(Me.btnTarget)
        Me.Controls.Add(Me.btnStartStop)
        Me.Controls.Add(Me.tbDataString)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbTargetName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbSourceName)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form1"
        Me.Text = "Communicator Test"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbSourceName As System.Windows.Forms.TextBox
    Friend WithEvents tbTargetName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbDataString As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnStartStop As System.Windows.Forms.Button
    Friend WithEvents btnTarget As System.Windows.Forms.Button
    Friend WithEvents btnSendData As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnSendCode As System.Windows.Forms.Button
    Friend WithEvents tbCommandCode As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
