''' <summary>
''' Tests an AdvancedTextBoxNS for the Colour parameter with its "not specified" check box and
''' description box, starting from entry 1. Each test hands Run a sequence of steps: the click on
''' the check box, the answer to the message box it opens, then checks of the box's ID, text,
''' description and lookup state. Ticking asks the Messages-table question: Yes clears the entry, No
''' undoes the tick, and RepressMSG skips the question.
''' </summary>
<TestFixture>
Public Class AdvancedTextBoxNSTests
    Inherits BoxOnAForm
    Private atbNS As AdvancedTextBoxNS
    Private chkNS As StdCheckBox
    Private txtDescription As StdTextBox

    <SetUp>
    Public Sub PutTheBoxOnAForm()
        atbNS = New AdvancedTextBoxNS With {.ParamName = "Colour", .CentralHandler = NewHandler()}
        PutOnAForm(atbNS)
        chkNS = New StdCheckBox With {.Top = 70, .Text = "Not specified"}
        txtDescription = New StdTextBox With {.Top = 100}
        frmHost.Controls.AddRange({chkNS, txtDescription})
        atbNS.NSCheckBox = chkNS
        atbNS.SetDescriptionTextBox = txtDescription
        ' Entry 1 is RED, so each test starts with "[RED] Red" in the box and "Red" in the
        ' description.
        atbNS.PopulateDetails(1)
        txtDescription.Text = atbNS.Description
    End Sub

    <Test>
    Public Sub TickingAsksAndYesClearsTheEntryUntilUnticked()
        Run(frmHost, Sub() Click(chkNS),
            Sub()
                StringAssert.Contains("MessageBox", Form.ActiveForm.GetType().Name)
                Answer("Yes")
            End Sub,
            Sub()
                Assert.AreEqual({"0", "", "", "True", "False"}, {CStr(atbNS.ID), atbNS.Text, txtDescription.Text, CStr(atbNS.SuppressLookup), CStr(btnBrowse.Visible)})
                Assert.IsTrue(chkNS.Checked)
                Click(chkNS)
            End Sub,
            Sub()
                ' Unticking after the entry was cleared opens no message box, so the host form
                ' stays the only visible one.
                Assert.AreEqual(1, VisibleForms(), "nothing to lose, nothing asked")
                Assert.AreEqual({False, False, True}, {chkNS.Checked, atbNS.SuppressLookup, btnBrowse.Visible})
            End Sub)
    End Sub

    <Test>
    Public Sub AnsweringNoUndoesTheTick()
        Run(frmHost, Sub() Click(chkNS), Sub() Answer("No"),
            Sub()
                Assert.IsFalse(chkNS.Checked)
                Assert.AreEqual({"1", "[RED] Red", "Red"}, {CStr(atbNS.ID), atbNS.Text, txtDescription.Text})
            End Sub)
    End Sub

    <Test>
    Public Sub RepressMSGTicksWithoutAsking()
        atbNS.RepressMSG = True
        Run(frmHost, Sub() Click(chkNS),
            Sub()
                Assert.AreEqual(1, VisibleForms())
                Assert.AreEqual({"True", "0", ""}, {CStr(chkNS.Checked), CStr(atbNS.ID), atbNS.Text})
            End Sub)
    End Sub

    <Test>
    Public Sub LoadNSTextBoxLoadsANormalOrANotSpecifiedEntry()
        ' Taken together, the three calls show three cases. ID 0 with 5 gives the not-specified
        ' state with the given text. ID 4 gives the Blue entry, unticked. ID 0 with 0 leaves the
        ' box empty and unticked.
        atbNS.LoadNSTextBox(0, 5, "NS", "not given")
        Assert.AreEqual({"True", "NS", "not given", "True"}, {CStr(chkNS.Checked), atbNS.Text, txtDescription.Text, CStr(atbNS.SuppressLookup)})
        atbNS.LoadNSTextBox(4, 5, "")
        Assert.AreEqual({"False", "[BLU] Blue", "Blue", "False"}, {CStr(chkNS.Checked), atbNS.Text, txtDescription.Text, CStr(atbNS.SuppressLookup)})
        atbNS.LoadNSTextBox(0, 0, "NS", "not given")
        Assert.AreEqual({"False", "0", ""}, {CStr(chkNS.Checked), CStr(atbNS.ID), atbNS.Text})
    End Sub
End Class
