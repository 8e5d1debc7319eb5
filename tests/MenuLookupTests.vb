Imports AdvancedSearch

''' <summary>
''' The expected results imply this data: "pic" matches one row (ID 12, PIC12 "Twelve"), "img"
''' matches two, IMG11 is ID 11 "Eleven", and the listing holds three rows in all.
''' </summary>
<TestFixture>
Public Class MenuLookupTests
    Inherits BoxOnAForm
    Private atbImage As AdvancedTextBox

    <SetUp>
    Public Sub PutTheBoxOnAForm()
        ' SetUp runs before each test, so every test gets a new box, a new central handler and a
        ' new host form from PutOnAForm.
        atbImage = New AdvancedTextBox With {.MenuName = "mnuImages_ListBox", .CentralHandler = NewHandler()}
        PutOnAForm(atbImage)
    End Sub

    <Test>
    Public Sub EnterTakesASingleListedRowWithoutADialog()
        Run(frmHost, Sub() atbImage.Focus(), Sub() Press("pic"), Sub() Press("{ENTER}"),
            Sub()
                ' A single matching row is taken directly. ID and NumericValue both become the
                ' row's ID, and focus skips the browse button and lands on txtNext.
                Assert.AreEqual({12, 12}, {atbImage.ID, atbImage.NumericValue})
                Assert.AreEqual("[PIC12] Twelve", atbImage.Text)
                Assert.IsTrue(txtNext.Focused)
            End Sub)
    End Sub

    <Test>
    Public Sub EnterWithSeveralRowsOpensTheListingToPickFrom()
        Run(frmHost, Sub() atbImage.Focus(), Sub() Press("img"), Sub() Press("{ENTER}"),
            Sub()
                ' The listing is modal, so this step runs on its own timer tick while the dialog
                ' is the active form.
                Dim frmList As Listing = CType(Form.ActiveForm, Listing)
                Assert.AreEqual(2, frmList.dgListing.Rows_Count)
                ' Of the two "img" rows, index 1 is expected to be ID 11. It is clicked here and
                ' confirmed by OK in the next step.
                ClickRow(frmList.dgListing, 1)
            End Sub,
            Sub() Answer("OK"), Wait(),
            Sub()
                ' After a pick from the listing, focus moves on just as it does after a direct
                ' match.
                Assert.AreEqual({11, 11}, {atbImage.ID, atbImage.NumericValue})
                Assert.IsTrue(txtNext.Focused)
            End Sub)
    End Sub

    <Test>
    Public Sub BrowseButtonOpensTheListing()
        ' The browse button opens the listing with no filter from the box, so it shows all three
        ' rows.
        Run(frmHost, Sub() Click(btnBrowse),
            Sub()
                Assert.AreEqual(3, CType(Form.ActiveForm, Listing).dgListing.Rows_Count)
                ' Typing inside the listing narrows it to img11, and Enter then takes that row
                ' without an OK click.
                Press("img11")
            End Sub,
            Sub() Press("{ENTER}"),
            Sub() Assert.AreEqual("[IMG11] Eleven", atbImage.Text))
    End Sub

    <Test>
    Public Sub SearchConditionsSearchFieldsAndConditionNarrowTheListing()
        ' All three boxes share one central handler. The two search-field values narrow atbFields'
        ' listing to a single row, so Enter on an empty box takes it. The condition "ID <> 10"
        ' narrows atbCondition's listing the same way.
        Dim atbFields As New AdvancedTextBox With {.MenuName = "mnuImages_ListBox", .CentralHandler = atbImage.GetCentralHandler, .Top = 70, .SearchField1Value = "A", .SearchField2Value = "icon"}
        Dim atbCondition As New AdvancedTextBox With {.MenuName = "mnuImages_ListBox", .CentralHandler = atbImage.GetCentralHandler, .Top = 100, .Condition = "ID <> 10"}
        frmHost.Controls.AddRange({atbFields, atbCondition})
        ' The indexer sets a search condition. With Category "B", "img" yields only ID 11 instead
        ' of two rows.
        atbImage("Category") = "B"
        Run(frmHost, Sub() atbImage.Focus(), Sub() Press("img"), Sub() Press("{ENTER}"),
            Sub() atbFields.Focus(), Sub() Press("{ENTER}"),
            Sub() atbCondition.Focus(), Sub() Press("img"), Sub() Press("{ENTER}"),
            Sub()
                ' Each lookup landed on a single row without a dialog, which VisibleForms confirms
                ' by counting only the host form.
                Assert.AreEqual({11, 12, 11}, {atbImage.ID, atbFields.ID, atbCondition.ID})
                Assert.AreEqual(1, VisibleForms())
            End Sub)
    End Sub

    ''' <summary>
    ''' The host's details object: knows code X1 as ID 50 and records what it was asked.
    ''' </summary>
    Private Class HostDetails
        Implements iGetDetails

        ''' <summary>
        ''' Records the search field of each call in order, so the test can check how the box asked
        ''' and how often.
        ''' </summary>
        Public ReadOnly Asked As New List(Of eSearchField)

        ''' <summary>
        ''' The ByRef parameters carry both input and output: the box passes in the typed code or
        ''' the ID, and reads the filled values back when True is returned.
        ''' </summary>
        Public Function GetDetails(ByRef lID As Long, ByRef sCode As String, ByRef sDescription As String, ByVal sSearch1 As String, ByVal sSearch2 As String, ByVal eSearch As eSearchField, ByVal chlHandler As CentralHandlerLibrary.Handler) As Boolean Implements iGetDetails.GetDetails
            Asked.Add(eSearch)
            ' ToUpper makes the code match case-insensitive, so the typed "x1" matches. An ID
            ' lookup matches only 50.
            If (eSearch = eSearchField.Code AndAlso sCode.ToUpper() = "X1") OrElse (eSearch = eSearchField.ID AndAlso lID = 50) Then
                lID = 50
                sCode = "X1"
                sDescription = "Fifty"
                Return True
            End If
            ' Returning False leaves the box to handle a miss; for ID 77 the box ends up empty
            ' with a Salmon background.
            Return False
        End Function
    End Class

    <Test>
    Public Sub DetailsObjectIsAskedBeforeTheListingOnEnterTabAndPopulateDetails()
        Dim objDetails As New HostDetails
        atbImage.DetailsObject = objDetails
        ' With a details object set, Enter on "x1" is answered by that object: ID 50 and no
        ' listing opened.
        Run(frmHost, Sub() atbImage.Focus(), Sub() Press("x1"), Sub() Press("{ENTER}"),
            Sub()
                Assert.AreEqual({50, 1}, {atbImage.ID, VisibleForms()})
                Assert.IsTrue(txtNext.Focused)
                atbImage.Focus()
            End Sub,
            Sub() Press("x1"), Sub() Press("{TAB}"),
            Sub()
                ' Tab goes through the details object as well, and fills the display text.
                Assert.AreEqual("[X1] Fifty", atbImage.Text)
                ' PopulateDetails asks by ID. An unknown ID empties the box and colours it Salmon,
                ' and a known ID restores the Window colour.
                atbImage.PopulateDetails(77)
                Assert.AreEqual({"", "Color [Salmon]"}, {atbImage.Text, atbImage.BackColor.ToString()})
                atbImage.PopulateDetails(50)
                Assert.AreEqual({"[X1] Fifty", "Color [Window]"}, {atbImage.Text, atbImage.BackColor.ToString()})
                ' Enter and Tab each asked by Code, then the two PopulateDetails calls each asked
                ' by ID.
                Assert.AreEqual({eSearchField.Code, eSearchField.Code, eSearchField.ID, eSearchField.ID}, objDetails.Asked)
            End Sub)
    End Sub

    <Test>
    Public Sub RecordImageShowsOnTheImageButtonWithTheDescriptionAsTooltip()
        Dim btnImage As New DevExpress.XtraEditors.SimpleButton With {.Text = "...", .Left = 220}
        ' The tooltip is a private field read by reflection, so renaming _tipToolTip breaks this
        ' test.
        Dim tipBox As ToolTip = CType(GetType(AdvancedTextBox).GetField("_tipToolTip", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(atbImage), ToolTip)
        atbImage.ImageBrowseButton = btnImage
        atbImage.ShowButtonTooltip = True
        frmHost.Controls.Add(btnImage)
        Run(frmHost, Sub() atbImage.Focus(), Sub() Press("pic"), Sub() Press("{ENTER}"),
            Sub()
                ' After the lookup the image button shows the record's image: the text is cleared,
                ' the back colour is transparent, and the image's pixel at 1,1 is blue.
                Assert.AreEqual({"", "Color [Transparent]"}, {btnImage.Text, btnImage.BackColor.ToString()})
                Assert.AreEqual(Color.Blue.ToArgb(), CType(btnImage.BackgroundImage, Bitmap).GetPixel(1, 1).ToArgb())
                ' Hover moves the pointer and nudges it one pixel so the tooltip sees movement.
                ' The six Wait steps that follow, at 150 ms each, give the tooltip time to appear.
                Hover(btnImage)
            End Sub, Wait(), Wait(), Wait(), Wait(), Wait(), Wait(),
            Sub()
                Assert.AreEqual("Twelve", tipBox.GetToolTip(btnImage))
                Hover(atbImage)
            End Sub, Wait(), Wait(), Wait(), Wait(), Wait(), Wait(),
            Sub()
                Assert.AreEqual("[PIC12] Twelve", tipBox.GetToolTip(atbImage))
                atbImage.Focus()
            End Sub,
            Sub() Press("p"),
            Sub()
                ' Typing a key drops the looked-up record, so the button returns to "..." with the
                ' Control back colour.
                Assert.AreEqual({"...", "Color [Control]"}, {btnImage.Text, btnImage.BackColor.ToString()})
                atbImage.ID = 99
                ' An ID that has no image leaves the button in its plain state.
                Assert.AreEqual("...", btnImage.Text, "no image for that record")
            End Sub)
    End Sub
End Class
