''' <summary>
''' Checks an AdvancedTextBox with no listing behind it: how each display mode builds the text from
''' code and description, how focus switches the text between the bare code and the full display,
''' and what typing and Enter do when no lookup runs. The focus tests drive a real form through Run,
''' so each step starts on a later timer tick, after the keys and focus changes of the step before
''' have reached the controls.
''' </summary>
<TestFixture>
Public Class AdvancedTextBoxTests

    <Test>
    Public Sub DisplayModesShowCodeAndDescription()
        Dim atbBox As New AdvancedTextBox
        Dim sShown As New List(Of String)
        ' The expected array holds two entries per mode, in this order: first with a code alone,
        ' then with the description "First" added.
        For Each eMode As DisplayMode In {DisplayMode.DISPLAY_ALL, DisplayMode.DISPLAY_CODE, DisplayMode.DISPLAY_DESCRIPTION, DisplayMode.DISPLAY_DESCRIPTION_CODE}
            atbBox.Mode = eMode
            ' The description is cleared before the code is set, so each mode's first entry shows
            ' how the box looks with a code and no description.
            atbBox.Description = ""
            atbBox.Code = "C1"
            sShown.Add(atbBox.Text)
            atbBox.Description = "First"
            sShown.Add(atbBox.Text)
        Next
        ' DISPLAY_ALL gives "C1" then "[C1] First". DISPLAY_CODE ignores the description.
        ' DISPLAY_DESCRIPTION falls back to the code while the description is empty.
        ' DISPLAY_DESCRIPTION_CODE puts the code last, as "First [C1]".
        Assert.AreEqual({"C1", "[C1] First", "C1", "C1", "C1", "First", "C1", "First [C1]"}, sShown)
    End Sub

    <Test>
    Public Sub FocusShowsTheCodeAndTypingDropsTheLookedUpValue()
        Dim frmHost As New Form
        Dim atbBox As New AdvancedTextBox, txtNext As New TextBox With {.Top = 40}
        Dim iIDChanges, iValueChanges As Integer
        AddHandler atbBox.ID_Changed, Sub() iIDChanges += 1
        AddHandler atbBox.ValueChanged, Sub() iValueChanges += 1
        frmHost.Controls.AddRange({atbBox, txtNext})
        atbBox.Code = "C1"
        atbBox.Description = "First"
        atbBox.NumericValue = 7
        ' The final count of two ID_Changed events takes one from this assignment and one from the
        ' ID being dropped after typing, while ValueChanged counts only the user's edit.
        atbBox.ID = 3
        Run(frmHost, Sub() atbBox.Focus(),
            Sub()
                ' While the box has focus it shows the bare code, so the user edits the code and
                ' not the formatted display.
                Assert.AreEqual("C1", atbBox.Text)
                txtNext.Focus()
            End Sub,
            Sub()
                Assert.AreEqual("[C1] First", atbBox.Text)
                Assert.AreEqual(0, iValueChanges)
                atbBox.Focus()
            End Sub,
            Sub() Press("X9"), Sub() txtNext.Focus(),
            Sub()
                ' Typing X9 and leaving drops the looked-up record: the ID goes to 0, the
                ' description is emptied and NumericValue is zeroed, so the text falls back to the
                ' typed code.
                Assert.AreEqual({0, 2, 1}, {atbBox.ID, iIDChanges, iValueChanges})
                Assert.AreEqual({"X9", "", "0"}, {atbBox.Code, atbBox.Description, CStr(atbBox.NumericValue)})
                Assert.AreEqual("X9", atbBox.Text)
            End Sub)
    End Sub

    <Test>
    Public Sub WithoutLookupEnterMovesOnAndRaisesEnterKeyPressed()
        Dim frmHost As New Form
        ' There are three ways of having no lookup. The first two boxes still carry a ParamName,
        ' which shows that ReadOnly and SuppressLookup each override it.
        Dim atbReadOnly As New AdvancedTextBox With {.ParamName = "Colour", .ReadOnly = True, .CentralHandler = NewHandler()}
        Dim atbSuppressed As New AdvancedTextBox With {.ParamName = "Colour", .SuppressLookup = True, .Top = 30}
        ' DisableMoveToNextField keeps focus on this last box when Enter is pressed, which the
        ' final step checks.
        Dim atbNoName As New AdvancedTextBox With {.Top = 60, .DisableMoveToNextField = True}
        Dim iPressed As Integer
        For Each atbBox As AdvancedTextBox In {atbReadOnly, atbSuppressed, atbNoName}
            AddHandler atbBox.EnterKey_Pressed, Sub() iPressed += 1
        Next
        frmHost.Controls.AddRange({atbReadOnly, atbSuppressed, atbNoName})
        Run(frmHost, Sub() atbReadOnly.Focus(), Sub() Press("{ENTER}"),
            Sub()
                Assert.IsTrue(atbSuppressed.Focused)
                Press("{ENTER}")
            End Sub,
            Sub()
                Assert.IsTrue(atbNoName.Focused)
                Press("{ENTER}")
            End Sub,
            Sub()
                Assert.IsTrue(atbNoName.Focused)
                ' EnterKey_Pressed fires on each of the three presses, whether or not focus moved,
                ' so the count is 3.
                Assert.AreEqual(3, iPressed)
            End Sub)
    End Sub
End Class
