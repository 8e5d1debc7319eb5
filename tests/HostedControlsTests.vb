Imports LANTAVIA_DX_Controls

<TestFixture>
Public Class HostedControlsTests

    <Test>
    Public Sub ProgressBarShowsValueOverMaximumAndLaysOutItsLabel()
        Dim pnlHost As New Panel With {.Size = New Size(400, 100)}
        Dim frmProgress As New frmProgressBar With {.Visible = True}
        pnlHost.Controls.Add(frmProgress)
        Dim prgBar As LANTAVIA_DX_ProgressBar = frmProgress.Controls.OfType(Of LANTAVIA_DX_ProgressBar).First()
        Dim lblStatus As LANTAVIA_DX_Label = frmProgress.Controls.OfType(Of LANTAVIA_DX_Label).First()
        frmProgress.ProgressBarMaximum = 50
        ' Setting the maximum alone writes nothing to the label; it stays empty until a value is
        ' set.
        Assert.AreEqual("", lblStatus.Text)
        frmProgress.ProgressBarValue = 12
        Assert.AreEqual("12/50", lblStatus.Text)
        frmProgress.Width = 200
        frmProgress.LabelAlignment = EnumLabelAlignment.Right
        ' With the label on the right and a width of 200, the bar takes 140 and the label takes
        ' the remaining 60, starting at x 140 and y 0.
        Assert.AreEqual({140, 140, 0, 60}, {prgBar.Width, lblStatus.Left, lblStatus.Top, lblStatus.Width})
        frmProgress.LabelAlignment = EnumLabelAlignment.Bottom
        frmProgress.Width = 250
        ' With the label at the bottom, the bar and the label both span the full 250, and the
        ' label starts directly below the bar.
        Assert.AreEqual({250, 0, prgBar.Height, 250}, {prgBar.Width, lblStatus.Left, lblStatus.Top, lblStatus.Width})
    End Sub

    <Test>
    Public Sub RichEditorTakesTypedText()
        Dim frmHost As New Form
        Dim rtfEditor As New DevExpRichEditorControl With {.Dock = DockStyle.Fill}
        frmHost.Controls.Add(rtfEditor)
        ' The editor must hold focus on a running form for the typed keys to arrive, so focusing
        ' it is a separate step before Press.
        Run(frmHost, Sub() rtfEditor.Focus(), Sub() Press("Hello"), Sub() Assert.AreEqual("Hello", rtfEditor.Text))
    End Sub
End Class
