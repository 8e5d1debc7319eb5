''' <summary>
''' Checks how the Std controls handle Enter and user edits on a running form. Enter moves focus
''' through each kind of control in turn unless the control keeps Enter for itself, a date picker
''' moves on when its drop-down closes, and StdTextBox raises ValueChanged for typed text only. Each
''' step runs on a later timer tick in Run, so the keys and focus changes of the previous step have
''' been processed before the next check.
''' </summary>
<TestFixture>
Public Class StdControlTests

    <Test>
    Public Sub EnterMovesOnThroughTheStandardControls()
        Dim frmHost As New Form
        Dim txtFirst As New StdTextBox, cboList As New StdComboBox, chkFlag As New StdCheckBox
        Dim optChoice As New StdRadioButton With {.Checked = True}, dtpDate As New StdDatePicker, tabPages As New StdTabControl
        Dim txtOnPage As New TextBox
        tabPages.TabPages.Add("Page")
        tabPages.TabPages(0).Controls.Add(txtOnPage)
        ' The controls are stacked and added in this order, and the Enter steps expect focus to
        ' follow it.
        Dim ctlOrder() As Control = {txtFirst, cboList, chkFlag, optChoice, dtpDate, tabPages}
        For iIndex As Integer = 0 To ctlOrder.Length - 1
            ctlOrder(iIndex).SetBounds(10, 10 + 30 * iIndex, 200, 25)
        Next
        tabPages.Height = 80
        frmHost.Controls.AddRange(ctlOrder)
        ' Enter on the tab control itself moves focus into the text box on its page.
        Run(frmHost, Sub() txtFirst.Focus(),
            Sub() Press("{ENTER}"), Sub() Assert.IsTrue(cboList.Focused, "cboList"),
            Sub() Press("{ENTER}"), Sub() Assert.IsTrue(chkFlag.Focused, "chkFlag"),
            Sub() Press("{ENTER}"), Sub() Assert.IsTrue(optChoice.Focused, "optChoice"),
            Sub() Press("{ENTER}"), Sub() Assert.IsTrue(dtpDate.Focused, "dtpDate"),
            Sub() Press("{ENTER}"), Sub() Assert.IsTrue(tabPages.Focused, "tabPages"),
            Sub() Press("{ENTER}"), Sub() Assert.IsTrue(txtOnPage.Focused))
    End Sub

    <Test>
    Public Sub EnterStaysWhereTheControlKeepsIt()
        Dim frmHost As New Form
        ' Multiline with AcceptsReturn makes the box keep Enter as a line break.
        Dim txtNotes As New StdTextBox With {.Multiline = True, .AcceptsReturn = True, .Height = 60}
        Dim tabPages As New StdTabControl With {.Top = 80}
        Dim txtOnPage As New TextBox, txtLast As New TextBox With {.Top = 200}
        tabPages.TabPages.Add("Page")
        tabPages.TabPages(0).Controls.Add(txtOnPage)
        frmHost.Controls.AddRange({txtNotes, tabPages, txtLast})
        Run(frmHost, Sub() txtNotes.Focus(), Sub() Press("a{ENTER}b"),
            Sub()
                Assert.IsTrue(txtNotes.Focused)
                ' "a{ENTER}b" gives two lines, which shows that Enter was typed into the box
                ' rather than moving focus.
                Assert.AreEqual({"a", "b"}, txtNotes.Lines)
                ' txtOnPage is a plain TextBox inside the StdTabControl. Enter pressed there is
                ' expected to leave focus where it is.
                txtOnPage.Focus()
            End Sub,
            Sub() Press("{ENTER}"), Sub() Assert.IsTrue(txtOnPage.Focused))
    End Sub

    ''' <summary>
    ''' Mono's DateTimePicker raises no CloseUp of its own, so this picker closes its drop-down
    ''' the way the framework does, through OnCloseUp.
    ''' </summary>
    Private Class ClosingDatePicker
        Inherits StdDatePicker

        ''' <summary>
        ''' Raises the close-up path through OnCloseUp, which both fires the CloseUp event and lets
        ''' the picker move focus on.
        ''' </summary>
        Public Sub CloseDropDown()
            OnCloseUp(EventArgs.Empty)
        End Sub
    End Class

    <Test>
    Public Sub DatePickerMovesOnWhenItsDropDownCloses()
        Dim frmHost As New Form
        Dim dtpDate As New ClosingDatePicker, txtNext As New TextBox With {.Top = 40}
        Dim bClosedUp As Boolean
        ' bClosedUp shows that CloseUp still reaches outside handlers alongside the move to the
        ' next field.
        AddHandler dtpDate.CloseUp, Sub() bClosedUp = True
        frmHost.Controls.AddRange({dtpDate, txtNext})
        Run(frmHost, Sub() dtpDate.Focus(), Sub() dtpDate.CloseDropDown(),
            Sub()
                Assert.IsTrue(bClosedUp)
                Assert.IsTrue(txtNext.Focused)
            End Sub)
    End Sub

    <Test>
    Public Sub StdTextBoxReportsOnlyTheUsersEditsOnLeaving()
        Dim frmHost As New Form
        Dim txtName As New StdTextBox, txtNext As New TextBox With {.Top = 40}
        Dim iChanges As Integer
        AddHandler txtName.ValueChanged, Sub() iChanges += 1
        frmHost.Controls.AddRange({txtName, txtNext})
        ' Text set in code before the box gets focus is not counted as a user edit.
        txtName.Text = "loaded"
        Run(frmHost, Sub() txtName.Focus(),
            Sub()
                ' Gaining focus selects all six characters of "loaded".
                Assert.AreEqual(6, txtName.SelectionLength)
                txtName.Text = "reloaded"
                txtNext.Focus()
            End Sub,
            Sub()
                ' Replacing the text in code while the box is focused also counts as no edit.
                Assert.AreEqual(0, iChanges)
                txtName.Focus()
            End Sub,
            Sub() Press("typed"), Sub() txtNext.Focus(),
            Sub()
                ' Only the typed text counts, and it is reported once, on leaving the box.
                Assert.AreEqual(1, iChanges)
                Assert.AreEqual("typed", txtName.Text)
                txtName.Dispose()
                ' After Dispose the private field behind the ValueChanged event is null, so
                ' disposing detaches every handler.
                Assert.IsNull(GetType(StdTextBox).GetField("ValueChangedEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(txtName))
            End Sub)
    End Sub

    <Test>
    Public Sub BaseTextBoxCarriesMinLengthAndRequiredWithoutCheckingThem()
        ' MinLength and Required are only stored: empty text with Required set raises nothing.
        Dim txtCode As New StdTextBox With {.MinLength = 3, .Required = True, .Text = ""}
        Assert.AreEqual({3, True}, {txtCode.MinLength, txtCode.Required})
    End Sub
End Class
