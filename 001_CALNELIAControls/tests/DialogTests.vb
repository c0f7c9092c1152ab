Imports CALNELIA.Controls
Imports CALNELIA.Lib
Imports CALNELIA.Lib.Display

''' <summary>
''' The six property dialogs, each opened through its control: OK writes the object and the control
''' shows it; Cancel changes nothing.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Gives the object a label name and places it at 10, 10 with size 200 by 20.
    ''' </summary>
    Private Shared Function Named(Of T As ControlBase)(ByVal CustomObject As T, ByVal name As String) As T
        CustomObject.LabelText = name
        Return Placed(CustomObject, 10, 10, 200, 20)
    End Function

    <Fact>
    Public Sub ButtonDialogEditsTheButton()
        ' A button has no prompt, so its label name stays empty and its caption lives in Text.
        Dim save As CustomButtonObject = Named(CustomButtonObject.CreateObject(), "")
        save.Text = "Save"
        Dim button As New CustomButtonControl
        button.InitializeWithObject(save)

        ' The cancelled second round sets every text box to Cancelled, yet Send must remain.
        OkThenCancel(button, "Button Properties",
            Sub(f) Find(Of TextBox)(f, "txtText").Text = "Send",
            Sub()
                Assert.Equal("Send", save.Text)
                Assert.Equal("Send", button.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub CheckBoxDialogEditsTheCheckBox()
        Dim paid As CustomCheckBoxObject = Named(CustomCheckBoxObject.CreateObject(), "Paid")
        Dim box As New CustomCheckBoxControl
        box.InitializeWithObject(paid)

        OkThenCancel(box, "Check Box Properties",
            Sub(f)
                Find(Of TextBox)(f, "txtPrompt").Text = "Paid in full"
                ' Ticking the default is what makes the control start checked, as the check below
                ' shows.
                Find(Of CheckBox)(f, "chkCheckedDefault").Checked = True
            End Sub,
            Sub()
                ' For a check box, the prompt is stored in Text, not in LabelText.
                Assert.Equal("Paid in full", paid.Text)
                Assert.True(paid.CheckedDefault)
                Assert.Equal("Paid in full", box.Text)
                Assert.True(box.Checked)
            End Sub)
    End Sub

    <Fact>
    Public Sub DateFieldDialogEditsTheField()
        Dim due As CustomDateFieldObject = Named(CustomDateFieldObject.CreateObject(), "Due")
        Dim field As New CustomDateFieldControl
        field.InitializeWithObject(due)
        Dim larger As New Font(FontFamily.GenericSansSerif, 14)

        OkThenCancel(field, "Date Field Properties",
            Sub(f)
                Find(Of TextBox)(f, "txtPrompt").Text = "Ship by"
                ' Unticking Display Prompt clears LabelVisible.
                Find(Of CheckBox)(f, "chkDisplayPrompt").Checked = False
                ' What the font dialog leaves behind when a font is chosen.
                Find(Of Label)(f, "lblDataFontSample").Font = larger
            End Sub,
            Sub()
                Assert.Equal("Ship by", due.LabelText)
                Assert.False(due.LabelVisible)
                ' OK saves the sample label's font as DateFont, and the field control takes it as
                ' its Font.
                Assert.Equal(larger, due.DateFont)
                Assert.Equal(larger, field.Font)
            End Sub)
    End Sub

    <Fact>
    Public Sub ListFieldDialogEditsTheField()
        Dim category As CustomListFieldObject = Named(CustomListFieldObject.CreateObject(), "Category")
        Dim field As New CustomListFieldControl
        field.InitializeWithObject(category)

        OkThenCancel(field, "List Field Properties",
            Sub(f) Find(Of TextBox)(f, "txtPrompt").Text = "Region",
            Sub()
                Assert.Equal("Region", category.LabelText)
                ' The list field control shows the prompt as its Text.
                Assert.Equal("Region", field.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub NumericFieldDialogEditsTheField()
        Dim quantity As CustomNumericFieldObject = Named(CustomNumericFieldObject.CreateObject(), "Qty")
        Dim field As New CustomNumericFieldControl
        field.InitializeWithObject(quantity)

        OkThenCancel(field, "Numeric Field Properties",
            Sub(f) Find(Of TextBox)(f, "txtPrompt").Text = "Quantity",
            Sub()
                Assert.Equal("Quantity", quantity.LabelText)
                ' The numeric field control shows the prompt as its Text.
                Assert.Equal("Quantity", field.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub TextFieldDialogEditsTheField()
        Dim phone As CustomTextFieldObject = Named(CustomTextFieldObject.CreateObject(), "Phone")
        Dim field As New CustomStringDisplayControl
        field.InitializeWithObject(phone)

        OkThenCancel(field, "Text Field Properties",
            Sub(f)
                Find(Of TextBox)(f, "txtPrompt").Text = "Mobile"
                Find(Of CheckBox)(f, "chkDisplayPrompt").Checked = False
            End Sub,
            Sub()
                Assert.Equal("Mobile", phone.LabelText)
                Assert.False(phone.LabelVisible)
                ' The text box control shows the label name as its Text, even with the prompt
                ' hidden.
                Assert.Equal("Mobile", field.Text)
            End Sub)
    End Sub

    ''' <summary>
    ''' A new text field cannot be saved without a name. A blank one is refused with a message, an
    ''' empty box disables OK, and a real name is saved.
    ''' </summary>
    <Fact>
    Public Sub NewFieldIsSavedOnlyWithAName()
        Dim display As New Form
        Dim field As New CustomStringDisplayControl
        display.Controls.Add(field)

        Drive(Sub() CType(field, ICustomControl).PopulateTagWithNewObject(),
            Upon("Text Field Properties",
                Sub(f)
                    ' With Cancel off and no control box, a saved OK is the only way out.
                    Assert.False(Find(Of Button)(f, "btnCancel").Enabled)
                    Assert.False(f.ControlBox)
                    ' Three spaces are not an empty box, so OK is enabled, but the save is
                    ' refused.
                    Find(Of TextBox)(f, "txtPrompt").Text = "   "
                    Click(f, "btnOK")
                End Sub),
            Upon("Unable to Save", Sub(f) f.Close()),
            Upon("Text Field Properties",
                Sub(f)
                    ' The refused save left the object's name empty.
                    Assert.Equal("", CType(field.Tag, ControlBase).LabelText)
                    Find(Of TextBox)(f, "txtPrompt").Text = ""
                    ' An empty prompt disables OK outright.
                    Assert.False(Find(Of Button)(f, "btnOK").Enabled)
                    Find(Of TextBox)(f, "txtPrompt").Text = "Phone"
                    Click(f, "btnOK")
                End Sub))

        Assert.Equal("Phone", CType(field.Tag, ControlBase).LabelText)
        ' The saved name is also shown as the control's Text.
        Assert.Equal("Phone", field.Text)
    End Sub
End Class
