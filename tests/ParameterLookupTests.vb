Imports ManageParameters

''' <summary>
''' The expected results imply this data for Colour: RED is ID 1, GRN "Green" is 2, GREY is 3 and
''' BLU "Blue" is 4, four rows in all, and "gr" matches two of them.
''' </summary>
<TestFixture>
Public Class ParameterLookupTests
    Inherits BoxOnAForm
    Private atbColour As AdvancedTextBox

    <SetUp>
    Public Sub PutTheBoxOnAForm()
        ' SetUp gives every test a new box with its own handler on a new host form.
        atbColour = New AdvancedTextBox With {.ParamName = "Colour", .CentralHandler = NewHandler()}
        PutOnAForm(atbColour)
    End Sub

    <Test>
    Public Sub EnterWithOneMatchFillsTheBoxAndMovesPastTheBrowseButton()
        Run(frmHost, Sub() atbColour.Focus(), Sub() Press("bl"), Sub() Press("{ENTER}"),
            Sub()
                ' "bl" matches only Blue, so the row is taken at once and focus skips the browse
                ' button.
                Assert.AreEqual({4, 4}, {atbColour.ID, atbColour.NumericValue})
                Assert.AreEqual("[BLU] Blue", atbColour.Text)
                Assert.IsTrue(txtNext.Focused)
                ' With BrowseButtonExist turned off, Enter no longer skips the button, so after
                ' the next lookup focus lands on btnBrowse itself.
                atbColour.BrowseButtonExist = False
                atbColour.Focus()
            End Sub,
            Sub() Press("red"), Sub() Press("{ENTER}"),
            Sub()
                ' "red" is an exact code, so it is taken even though other codes start with those
                ' letters.
                Assert.AreEqual(1, atbColour.ID, "an exact code wins over the codes that start with it")
                Assert.IsTrue(btnBrowse.Focused)
            End Sub)
    End Sub

    <Test>
    Public Sub EnterWithSeveralMatchesOrNoneOpensTheListToPickFrom()
        Dim frmList As frmParamListbox = Nothing
        Run(frmHost, Sub() atbColour.Focus(), Sub() Press("gr"), Sub() Press("{ENTER}"),
            Sub()
                frmList = CType(Form.ActiveForm, frmParamListbox)
                ' "gr" matches two codes, so the list opens. Row index 1 is GREY, ID 3.
                Assert.AreEqual(2, frmList.dgListing.Rows_Count)
                ClickRow(frmList.dgListing, 1)
            End Sub,
            Sub() Answer("OK"), Wait(),
            Sub()
                Assert.AreEqual({3, 3}, {atbColour.ID, atbColour.NumericValue})
                Assert.AreEqual("GREY", atbColour.Code)
                Assert.IsTrue(txtNext.Focused, "moved on after the pick")
                atbColour.Focus()
            End Sub,
            Sub() Press("zz"), Sub() Press("{ENTER}"),
            Sub()
                frmList = CType(Form.ActiveForm, frmParamListbox)
                ' When nothing matches, the list still opens, with zero rows.
                Assert.AreEqual(0, frmList.dgListing.Rows_Count)
                ' Editing inside the list filters it again. The text becomes "b", which matches
                ' only Blue, because rows of other parameters are left out.
                Press("{BACKSPACE}{BACKSPACE}b")
            End Sub,
            Sub()
                Assert.AreEqual(1, frmList.dgListing.Rows_Count, "Blue, not Big of another parameter")
                Answer("Cancel")
            End Sub,
            Sub()
                ' Cancel leaves the ID at 0 and returns focus to the box.
                Assert.AreEqual(0, atbColour.ID)
                Assert.IsTrue(atbColour.Focused)
            End Sub)
    End Sub

    <Test>
    Public Sub TabTakesOnlyAnExactMatchAndOpensNoList()
        ' Tab with a partial code opens no list and takes nothing.
        Run(frmHost, Sub() atbColour.Focus(), Sub() Press("gr"), Sub() Press("{TAB}"),
            Sub()
                Assert.AreEqual(1, VisibleForms())
                Assert.AreEqual(0, atbColour.ID)
                atbColour.Focus()
            End Sub,
            Sub() Press("grey"), Sub() Press("{TAB}"),
            Sub()
                ' The exact code "grey" is taken on Tab, and focus follows the plain tab order
                ' onto btnBrowse, unlike Enter, which skips the button.
                Assert.AreEqual(3, atbColour.ID)
                Assert.IsTrue(btnBrowse.Focused)
            End Sub)
    End Sub

    <Test>
    Public Sub BrowseButtonOpensTheWholeList()
        ' A record already loaded does not filter the browse list, which still shows all four
        ' rows.
        atbColour.PopulateDetails(1)
        Run(frmHost, Sub() Click(btnBrowse),
            Sub()
                Dim frmList As frmParamListbox = CType(Form.ActiveForm, frmParamListbox)
                Assert.AreEqual(4, frmList.dgListing.Rows_Count)
                Press("blu")
            End Sub,
            Sub() Press("{ENTER}"),
            Sub()
                Assert.AreEqual(4, atbColour.ID)
                Assert.AreEqual("[BLU] Blue", atbColour.Text)
            End Sub)
    End Sub

    <Test>
    Public Sub SearchConditionNarrowsTheParameters()
        ' Region "S" narrows "gr" to a single row, ID 2, so Enter takes it without opening a
        ' dialog.
        atbColour("Region") = "S"
        Run(frmHost, Sub() atbColour.Focus(), Sub() Press("gr"), Sub() Press("{ENTER}"),
            Sub() Assert.AreEqual({2, 1}, {atbColour.ID, VisibleForms()}))
    End Sub

    <Test>
    Public Sub OptionsChangeWhatEnterDoes()
        ' AlwaysExactMatch makes "gr" open no list and take nothing. Enter still moves focus on to
        ' atbStay.
        Dim atbExact As New AdvancedTextBox With {.ParamName = "Colour", .AlwaysExactMatch = True, .Top = 70, .CentralHandler = NewHandler()}
        Dim atbStay As New AdvancedTextBox With {.ParamName = "Colour", .DisableMoveToNextField = True, .Top = 100, .CentralHandler = NewHandler()}
        Dim txtLast As New TextBox With {.Top = 130}
        ' DoNotBrowseEmpty makes Enter on an empty box move on instead of opening the list.
        atbColour.DoNotBrowseEmpty = True
        frmHost.Controls.AddRange({atbExact, atbStay, txtLast})
        Run(frmHost, Sub() atbColour.Focus(), Sub() Press("{ENTER}"),
            Sub()
                Assert.IsTrue(txtNext.Focused, "an empty box opens no list")
                atbExact.Focus()
            End Sub,
            Sub() Press("gr"), Sub() Press("{ENTER}"),
            Sub()
                Assert.AreEqual({1, 0}, {VisibleForms(), atbExact.ID})
                Assert.IsTrue(atbStay.Focused)
                Press("blu")
            End Sub,
            Sub() Press("{ENTER}"),
            Sub()
                ' DisableMoveToNextField keeps focus on the box even after a successful lookup.
                Assert.AreEqual(4, atbStay.ID)
                Assert.IsTrue(atbStay.Focused)
            End Sub)
    End Sub

    <Test>
    Public Sub PopulateDetailsLoadsTheParameterOfAnID()
        Dim btnImage As New DevExpress.XtraEditors.SimpleButton With {.Text = "..."}
        atbColour.ImageBrowseButton = btnImage
        ' PopulateDetails also works on a form that is not running. It fills the text, the numeric
        ' value and the image button.
        atbColour.PopulateDetails(2)
        Assert.AreEqual({"[GRN] Green", "2", ""}, {atbColour.Text, CStr(atbColour.NumericValue), btnImage.Text})
        Assert.IsNotNull(btnImage.BackgroundImage)
        atbColour.PopulateDetails(99)
        ' An unknown ID, 99, empties the box, resets the button to "..." and colours the box
        ' Salmon.
        Assert.AreEqual({"", "...", "Color [Salmon]"}, {atbColour.Text, btnImage.Text, atbColour.BackColor.ToString()})
        atbColour.ID = 0
        ' With no argument, PopulateDetails uses the current ID. ID 0 clears the box and restores
        ' the Window colour instead of marking an error.
        atbColour.PopulateDetails()
        Assert.AreEqual({"", "Color [Window]"}, {atbColour.Text, atbColour.BackColor.ToString()})
    End Sub
End Class
