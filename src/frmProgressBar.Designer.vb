Partial Class frmProgressBar
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents prgProgressBar As LANTAVIA_DX_Controls.LANTAVIA_DX_ProgressBar
    Friend WithEvents lblStatus As LANTAVIA_DX_Controls.LANTAVIA_DX_Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.prgProgressBar = New LANTAVIA_DX_Controls.LANTAVIA_DX_ProgressBar()
        Me.lblStatus = New LANTAVIA_DX_Controls.LANTAVIA_DX_Label()
        Me.SuspendLayout()
        '
        'prgProgressBar
        '
        Me.prgProgressBar.Location = New System.Drawing.Point(5, 5)
        Me.prgProgressBar.Name = "prgProgressBar"
        Me.prgProgressBar.Size = New System.Drawing.Size(75, 23)
        Me.prgProgressBar.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(88, 4)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(49, 23)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmProgressBar
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(103, 32)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.prgProgressBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(103, 32)
        Me.Name = "frmProgressBar"
        Me.Text = "frmProgressBar"
        Me.ResumeLayout(False)

    End Sub

End Class
