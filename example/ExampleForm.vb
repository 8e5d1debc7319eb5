Imports DevExpress.XtraEditors

''' <summary>
''' The example host: one form with each control of the library wired as a host program does.
''' </summary>
Public Class ExampleForm
    Inherits Form

    ''' <summary>
    ''' Every box on the form is given this one handler, so they all read the tables and the menu
    ''' registration that NewHandler sets up.
    ''' </summary>
    Private ReadOnly _chlHandler As CentralHandlerLibrary.Handler = NewHandler()
    ''' <summary>
    ''' The y position of the next row; each AddRow call places its controls here and then moves it
    ''' down by the row's tallest control plus 8 pixels.
    ''' </summary>
    Private _iTop As Integer = 10

    Public Sub New()
        Text = "AdvancedTextBox example"
        ClientSize = New Size(720, 560)

        Dim atbColour As New AdvancedTextBox.AdvancedTextBox With {.ParamName = "Colour", .CentralHandler = _chlHandler, .ShowButtonTooltip = True}
        AddLookupRow("Colour (parameter)", atbColour)

        ' The menu name matches the one NewHandler registers, which ties it to the Images table
        ' with Category and Kind as its search columns.
        Dim atbImage As New AdvancedTextBox.AdvancedTextBox With {.MenuName = "mnuImages_ListBox", .CentralHandler = _chlHandler, .ShowButtonTooltip = True}
        AddLookupRow("Image (menu)", atbImage)

        ' Same menu, but with ImageDetails as the details object, which finds records in the
        ' Images table by ID or by code.
        Dim atbDetails As New AdvancedTextBox.AdvancedTextBox With {.MenuName = "mnuImages_ListBox", .CentralHandler = _chlHandler, .DetailsObject = New ImageDetails}
        AddRow("Image (details object)", atbDetails)

        Dim atbNS As New AdvancedTextBoxNS With {.ParamName = "Colour", .CentralHandler = _chlHandler}
        Dim btnBrowse As New Button With {.Text = "...", .Width = 30}
        Dim chkNS As New StdCheckBox With {.Text = "Not specified", .Width = 110}
        Dim txtDescription As New StdTextBox With {.Width = 160}
        AddRow("Colour or not specified", atbNS, btnBrowse, chkNS, txtDescription)
        atbNS.BrowseButton = btnBrowse
        atbNS.NSCheckBox = chkNS
        atbNS.SetDescriptionTextBox = txtDescription
        ' Copies the box's description into the separate text box each time the box raises
        ' ID_Changed.
        AddHandler atbNS.ID_Changed, Sub() txtDescription.Text = atbNS.Description

        Dim cboSize As New StdComboBox
        cboSize.Items.AddRange({"Small", "Medium", "Large"})
        AddRow("Text, combo", New StdTextBox, cboSize)
        AddRow("Check, radio, date", New StdCheckBox With {.Text = "Flag", .Width = 60}, New StdRadioButton With {.Text = "Choice", .Checked = True, .Width = 70}, New StdDatePicker)
        Dim tabPages As New StdTabControl With {.Size = New Size(400, 70)}
        tabPages.TabPages.Add("First")
        tabPages.TabPages.Add("Second")
        tabPages.TabPages(0).Controls.Add(New StdTextBox With {.Location = New Point(5, 5)})
        AddRow("Tab control", tabPages)

        Dim pnlProgress As New Panel With {.Size = New Size(300, 50)}
        ' The progress form is docked to fill the panel, so AddRow lays out the panel's 300 by 50
        ' size.
        Dim frmProgress As New frmProgressBar With {.Visible = True, .Dock = DockStyle.Fill}
        pnlProgress.Controls.Add(frmProgress)
        ' With a maximum of 50 and a value of 20 the bar is two fifths full.
        frmProgress.ProgressBarMaximum = 50
        frmProgress.ProgressBarValue = 20
        AddRow("Progress", pnlProgress)
        AddRow("Rich text", New DevExpRichEditorControl With {.Size = New Size(560, 120)})
    End Sub

    ''' <summary>
    ''' A lookup box with its browse button and its image button beside it.
    ''' </summary>
    Private Sub AddLookupRow(ByVal sLabel As String, ByVal atbBox As AdvancedTextBox.AdvancedTextBox)
        Dim btnBrowse As New Button With {.Text = "...", .Width = 30}
        ' When this 40-high button is the tallest control in the row, the next row starts 40 + 8 =
        ' 48 pixels lower.
        Dim btnImage As New SimpleButton With {.Text = "...", .Size = New Size(40, 40), .TabStop = False}
        AddRow(sLabel, atbBox, btnBrowse, btnImage)
        atbBox.BrowseButton = btnBrowse
        atbBox.ImageBrowseButton = btnImage
    End Sub

    ''' <summary>
    ''' Puts a 140-wide label at x 10, 3 pixels below the row's top, then places the controls left
    ''' to right from x 150 with 6 pixels between them; in a lookup row the box sits at 150, the
    ''' 30-wide browse button at 356 and the image button at 392.
    ''' </summary>
    Private Sub AddRow(ByVal sLabel As String, ByVal ParamArray ctlRow() As Control)
        Controls.Add(New Label With {.Text = sLabel, .Location = New Point(10, _iTop + 3), .Width = 140})
        Dim iLeft As Integer = 150
        Dim iHeight As Integer = 0
        For Each ctlItem As Control In ctlRow
            ' The width is set before the next lines read it, so every lookup box is 200 wide.
            If TypeOf ctlItem Is AdvancedTextBox.AdvancedTextBox Then ctlItem.Width = 200
            ctlItem.Location = New Point(iLeft, _iTop)
            Controls.Add(ctlItem)
            iLeft += ctlItem.Width + 6
            iHeight = Math.Max(iHeight, ctlItem.Height)
        Next
        ' With no controls the height stays 0 and the next row starts only 8 pixels lower.
        _iTop += iHeight + 8
    End Sub
End Class

''' <summary>
''' The example's details object: finds an image record by code or by ID in the host's data.
''' </summary>
Public Class ImageDetails
    Implements iGetDetails

    ''' <summary>
    ''' An ID search compares the row's ID with lID, and a Code search compares codes ignoring case.
    ''' The first match overwrites all three ByRef values with the row's own, so a search for
    ''' "img10" comes back with the code "IMG10". With no match it returns False and leaves the
    ''' ByRef values as they were.
    ''' </summary>
    Public Function GetDetails(ByRef lID As Long, ByRef sCode As String, ByRef sDescription As String, ByVal sSearch1 As String, ByVal sSearch2 As String, ByVal eSearch As eSearchField, ByVal chlHandler As CentralHandlerLibrary.Handler) As Boolean Implements iGetDetails.GetDetails
        For Each drwImage As DataRow In chlHandler.DatabaseObject.Tables.Tables("Images").Rows
            If (eSearch = eSearchField.ID AndAlso CLng(drwImage("ID")) = lID) OrElse (eSearch = eSearchField.Code AndAlso String.Equals(CStr(drwImage("Code")), sCode, StringComparison.OrdinalIgnoreCase)) Then
                lID = CLng(drwImage("ID"))
                sCode = CStr(drwImage("Code"))
                sDescription = CStr(drwImage("Description"))
                Return True
            End If
        Next
        Return False
    End Function
End Class

Module Program
    Public Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New ExampleForm)
    End Sub
End Module
