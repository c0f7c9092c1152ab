Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Reflection
Imports CALNELIA.Controls
Imports CALNELIA.Lib
Imports CALNELIA.Lib.Display

''' <summary>
''' The library's jobs, each run through the controls the way a form designer runs them.
''' </summary>
Public Class ControlJobTests

    ''' <summary>
    ''' A control already on a form gets a new picture object from PopulateTagWithNewObject. Its
    ''' bounds come from the control, and its label and size mode come from the dialog that opens.
    ''' </summary>
    <Fact>
    Public Sub NewElementGetsItsObjectAndItsDialog()
        Dim display As New Form
        Dim picture As New CustomPictureFieldControl With {.Bounds = New Rectangle(30, 40, 120, 100)}
        display.Controls.Add(picture)

        ' The call blocks while the modal Picture Properties dialog is open. Drive runs the step
        ' inside that dialog's message loop once it is the newest modal window.
        Drive(Sub() CType(picture, ICustomControl).PopulateTagWithNewObject(), Upon("Picture Properties",
            Sub(f)
                ' A new element can be neither cancelled nor saved before it has a name.
                Assert.False(Find(Of Button)(f, "btnCancel").Enabled)
                ' There is no control box either, so the window offers no way out but OK.
                Assert.False(f.ControlBox)
                Assert.False(Find(Of Button)(f, "btnOK").Enabled)
                ' The dialog shows a sample picture even though no record exists yet.
                Assert.NotNull(Find(Of PictureBox)(f, "SamplePicture").Image)
                Find(Of TextBox)(f, "txtPrompt").Text = "Photo"
                ' The Center radio button becomes PictureFieldSizeModes.Center on the object, as
                ' checked below.
                Find(Of RadioButton)(f, "RadioButtonCenter").Checked = True
                ' Click posts the press, so the step returns before the dialog closes, and then
                ' the blocking call above resumes.
                Click(f, "btnOK")
            End Sub))

        Dim made As CustomPictureFieldObject = Assert.IsType(Of CustomPictureFieldObject)(picture.Tag)
        ' The object copies the control's Bounds: Left 30, Top 40, Width 120, Height 100.
        Assert.Equal(New Rectangle(30, 40, 120, 100), New Rectangle(made.LeftLocation, made.TopLocation, made.WidthSize, made.HeightSize))
        Assert.Equal("Photo", made.LabelText)
        Assert.Equal(PictureFieldSizeModes.Center, made.SizeMode)
    End Sub

    ''' <summary>
    ''' A font chosen in the font dialog goes only to the dialog's sample label. Cancel must leave
    ''' the object's LabelFont as the very instance it had.
    ''' </summary>
    <Fact>
    Public Sub CancelKeepsAFontChosenInTheDialog()
        Dim photo As CustomPictureFieldObject = Placed(CustomPictureFieldObject.CreateObject(), 0, 0, 100, 100)
        photo.LabelText = "Photo"
        Dim chosen As Font = photo.LabelFont
        Dim picture As New CustomPictureFieldControl
        picture.InitializeWithObject(photo)

        ' Three steps run in order: open the font dialog, accept it, then inspect the properties
        ' dialog once it is the newest modal window again.
        Drive(AddressOf picture.ModifyProperties,
            Upon("Picture Properties", Sub(f) Click(f, "btnPromptFont")),
            Upon("Font",
                Sub(f)
                    ' The common font dialog's buttons have no names here, so OK is found by its
                    ' caption.
                    Dim ok As Button = All(Of Button)(f).Single(Function(b) b.Text = "OK")
                    ' This is posted like Click, so the step returns and the font dialog closes in
                    ' its own loop.
                    f.BeginInvoke(New MethodInvoker(AddressOf ok.PerformClick))
                End Sub),
            Upon("Picture Properties",
                Sub(f)
                    ' After the font dialog's OK, the sample label holds a different Font instance
                    ' from the object's.
                    Assert.NotSame(chosen, Find(Of Label)(f, "lblFontPromptSample").Font)
                    Click(f, "btnCancel")
                End Sub))

        ' Same, not Equal: Cancel keeps the object's own reference.
        Assert.Same(chosen, photo.LabelFont)
    End Sub

    ''' <summary>
    ''' A label control loaded from a field object acts as that field's prompt: its text, font,
    ''' place and visibility come from the object's Label properties.
    ''' </summary>
    <Fact>
    Public Sub PromptLabelIsLoadedFromItsField()
        Dim phone As CustomTextFieldObject = CustomTextFieldObject.CreateObject()
        phone.LabelText = "Phone"
        phone.LabelFont = New Font(FontFamily.GenericSansSerif, 11, FontStyle.Italic)
        phone.LabelLeft = 12
        phone.LabelTop = 34
        phone.LabelVisible = False
        Dim prompt As New CustomLabelControl

        prompt.InitializeWithObject(phone)

        ' Tag holds the same object, not a copy.
        Assert.Same(phone, prompt.Tag)
        Assert.Equal("Phone", prompt.Text)
        Assert.Equal(phone.LabelFont, prompt.Font)
        Assert.Equal(New Point(12, 34), prompt.Location)
        Assert.False(prompt.Visible)
    End Sub

    <Fact>
    Public Sub MovesAreKeptInsideAndWrittenBack()
        Dim display As New Form With {.ClientSize = New Size(400, 300)}
        Dim phone As CustomTextFieldObject = Placed(CustomTextFieldObject.CreateObject(), 10, 10, 200, 20)
        phone.LabelText = "Phone"
        phone.LabelLeft = 30
        phone.LabelTop = 40
        Dim field As New CustomStringDisplayControl
        Dim prompt As New CustomLabelControl
        field.InitializeWithObject(phone)
        prompt.InitializeWithObject(phone)
        ' Both controls share one object. The field writes LeftLocation and TopLocation, and the
        ' prompt writes LabelLeft and LabelTop.
        display.Controls.AddRange(New Control() {field, prompt})
        Dim refreshes As Integer
        AddHandler field.RefreshParent, Sub() refreshes += 1

        ' 300 + 200 passes the right edge of 400, so the field comes back to 200.
        field.Left = 300
        ' -15 is above the top edge, so it is pulled to 0.
        field.Top = -15

        Assert.Equal(New Point(200, 0), field.Location)
        ' Width and height are unchanged; only the place was written back.
        Assert.Equal(New Rectangle(200, 0, 200, 20), New Rectangle(phone.LeftLocation, phone.TopLocation, phone.WidthSize, phone.HeightSize))
        ' Each of the two moves raised RefreshParent once.
        Assert.Equal(2, refreshes)

        ' -5 passes the left edge and comes back to 0. 120 is inside and stays.
        prompt.Location = New Point(-5, 120)

        Assert.Equal(New Point(0, 120), prompt.Location)
        Assert.Equal(New Point(0, 120), New Point(phone.LabelLeft, phone.LabelTop))
        ' The prompt's move leaves the field's place in the object untouched.
        Assert.Equal(New Point(200, 0), New Point(phone.LeftLocation, phone.TopLocation))

        ' An object moved both ways is placed where it says when its element reloads it.
        Dim save As CustomButtonObject = Placed(CustomButtonObject.CreateObject(), 10, 10, 75, 25)
        save.Text = "Save"
        Dim button As New CustomButtonControl
        button.InitializeWithObject(save)
        display.Controls.Add(button)
        ' The object is changed directly. Refresh then has the button read its place from the
        ' object.
        save.LeftLocation = 50
        save.TopLocation = 60
        button.Refresh()
        Assert.Equal(New Point(50, 60), button.Location)
        ' Reloading keeps 50, 60 as they are, since both lie inside the 400 by 300 client area.
        Assert.Equal(New Point(50, 60), New Point(save.LeftLocation, save.TopLocation))
    End Sub

    ''' <summary>A numeric field that is sent keys the way the keyboard sends them.</summary>
    Private Class KeyedNumericField
        Inherits CustomNumericFieldControl

        ''' <summary>
        ''' Sends the key through the protected OnKeyPress as the keyboard would. The control marks
        ''' a key it refuses or takes over as Handled, so False means the key never reaches the
        ''' text.
        ''' </summary>
        Public Function Takes(ByVal key As Char) As Boolean
            Dim press As New KeyPressEventArgs(key)
            OnKeyPress(press)
            Return Not press.Handled
        End Function
    End Class

    <Fact>
    Public Sub NumericFieldTakesOnlyANumber()
        Dim field As New KeyedNumericField With {.Text = "12"}

        Assert.True(field.Takes("7"c))
        Assert.False(field.Takes("a"c))
        ' The first decimal point is accepted.
        Assert.True(field.Takes("."c))
        field.Text = "12.5"
        ' A second point is refused once the text already holds one.
        Assert.False(field.Takes("."c))
        ' ChrW(8) is backspace, which passes, so deleting still works.
        Assert.True(field.Takes(ChrW(8)))
        ' The minus key is swallowed and toggles a leading sign instead; the caret stays after the
        ' digits, so the next one typed follows them.
        field.SelectionStart = field.TextLength
        Assert.False(field.Takes("-"c))
        ' Typed at the end: -12.5 followed by 0 gives -12.50.
        field.SelectedText = "0"
        Assert.Equal("-12.50", field.Text)
        ' A second minus removes the sign again.
        field.Takes("-"c)
        field.SelectedText = "1"
        ' The caret was still at the end, so the 1 follows: 12.50 then 1 gives 12.501.
        Assert.Equal("12.501", field.Text)
    End Sub

    ''' <summary>
    ''' The list shows color names with spaces between words, while ColorName takes and gives the
    ''' name without spaces.
    ''' </summary>
    <Fact>
    Public Sub ColorListSelectsByNameAndTellsTheChoice()
        Dim colors As New CustomColorListControl
        Dim list As ComboBox = Find(Of ComboBox)(colors, "cbxColorSelect")
        Dim swatch As Panel = Find(Of Panel)(colors, "pnlDisplayColor")

        ' Setting the property selects the spaced name in the list and paints the swatch.
        colors.ColorName = "DimGray"
        Assert.Equal("Dim Gray", list.SelectedItem)
        Assert.Equal(Color.DimGray, swatch.BackColor)

        Dim told As New List(Of String)
        ' The handler is added after the first selection, so only the pick below is reported.
        AddHandler colors.ColorChanged, Sub() told.Add(colors.ColorName)
        list.SelectedItem = "Light Sea Green"
        ' One event fires per selection change, and ColorName already holds the new name when it
        ' fires.
        Assert.Equal({"LightSeaGreen"}, told)
        Assert.Equal(Color.LightSeaGreen, swatch.BackColor)
    End Sub

    ''' <summary>
    ''' Binds the field object to column, labels it name, then loads the control from it, so the
    ''' result is ready to add to a form.
    ''' </summary>
    Private Shared Function Field(ByVal element As Control, ByVal CustomObject As ControlBaseWithLabel, ByVal column As String, ByVal name As String) As Control
        CustomObject.DataSource = column
        CustomObject.LabelText = name
        CType(element, ICustomControl).InitializeWithObject(CustomObject)
        Return element
    End Function

    ''' <summary>
    ''' The calculated field's dialog lists the other fields on the same form by their labels and
    ''' turns the stored expression back into settings. Pressing OK then writes a new expression.
    ''' </summary>
    <Fact>
    Public Sub CalculatedFieldReadsAndWritesItsExpressionOverSiblingFields()
        Dim display As New Form
        display.Controls.Add(Field(New CustomNumericFieldControl, CustomNumericFieldObject.CreateObject(), "Price", "Unit Price"))
        display.Controls.Add(Field(New CustomNumericFieldControl, CustomNumericFieldObject.CreateObject(), "Qty", "Quantity"))
        display.Controls.Add(Field(New CustomDateFieldControl, CustomDateFieldObject.CreateObject(), "Due", "Due Date"))
        Dim reminder As CustomCalculatedFieldObject = CustomCalculatedFieldObject.CreateObject()
        reminder.LabelText = "Reminder"
        reminder.CalculationType = 5
        ' A column appears in the expression by its DataSource name in brackets, not by its label.
        reminder.DataSource = "DateAdd(day, -14, [Due])"
        Dim calculated As New CustomCalculatedFieldControl
        ' The calculated control's column is its own expression.
        display.Controls.Add(Field(calculated, reminder, reminder.DataSource, "Reminder"))

        Drive(AddressOf calculated.ModifyProperties, Upon("Calculated Field",
            Sub(f)
                ' Only the date field is offered for a date calculation, and it is named by its
                ' label.
                Assert.Equal({"Due Date"}, Find(Of ComboBox)(f, "DateCalcDateField").Items.Cast(Of String)())
                ' Only numeric fields appear here, Quantity before Unit Price, though the Price
                ' field was added first.
                Assert.Equal({"Quantity", "Unit Price"}, Find(Of ComboBox)(f, "calcMathFieldField_Field1").Items.Cast(Of String)())
                ' [Due] in the expression is read back as the field labelled Due Date.
                Assert.Equal("Due Date", Find(Of ComboBox)(f, "DateCalcDateField").Text)
                ' The -14 is read back as Days Before, with 14 in the spin box.
                Assert.Equal("Days Before", Find(Of ComboBox)(f, "DateCalcBeforeAfter").Text)
                Dim days As DevExpress.XtraEditors.SpinEdit = Find(Of DevExpress.XtraEditors.SpinEdit)(f, "DateCalcDaysSpin")
                Assert.Equal(14D, days.Value)
                Find(Of ComboBox)(f, "DateCalcBeforeAfter").SelectedItem = "Days After"
                days.Value = 30
                Click(f, "btnOK")
            End Sub))

        ' The rebuilt expression puts the column name Due in brackets, not the label, and 30 with
        ' no sign.
        Assert.Equal("DateAdd(day, 30, [Due])", reminder.DataSource)
    End Sub

    ''' <summary>
    ''' OK is enabled only when the settings that the chosen calculation type needs are given, and
    ''' the check reruns on each change.
    ''' </summary>
    <Fact>
    Public Sub CalculatedFieldTakesOkOnlyWithWhatItsTypeNeeds()
        Dim display As New Form
        display.Controls.Add(Field(New CustomNumericFieldControl, CustomNumericFieldObject.CreateObject(), "Qty", "Quantity"))
        display.Controls.Add(Field(New CustomDateFieldControl, CustomDateFieldObject.CreateObject(), "Due", "Due Date"))
        Dim total As CustomCalculatedFieldObject = CustomCalculatedFieldObject.CreateObject()
        Dim calculated As New CustomCalculatedFieldControl
        ' The object starts with an empty DataSource, so Cancel must leave it empty.
        display.Controls.Add(Field(calculated, total, "", "Total"))
        Dim sum As CheckedListBox = Nothing

        Drive(AddressOf calculated.ModifyProperties,
            Upon("Calculated Field",
                Sub(f)
                    Dim type As ComboBox = Find(Of ComboBox)(f, "cmbCalculationType")
                    ' The type at index 5 needs a date field. None is chosen yet, so OK stays off.
                    type.SelectedIndex = 5
                    Assert.False(Find(Of Button)(f, "btnOK").Enabled)
                    ' Picking the only date field is enough for this type.
                    Find(Of ComboBox)(f, "DateCalcDateField").SelectedItem = "Due Date"
                    Assert.True(Find(Of Button)(f, "btnOK").Enabled)
                    ' Index 4 uses the checked list of fields, which is kept in sum for the later
                    ' steps.
                    type.SelectedIndex = 4
                    sum = Find(Of CheckedListBox)(f, "chkLBSumFields")
                    ' The tick's effect on OK is checked in the next step, one timer tick later.
                    sum.SetItemChecked(0, True)
                End Sub),
            Upon("Calculated Field",
                Sub(f)
                    ' A tick toggled without a change of selection rechecks OK too.
                    Assert.True(Find(Of Button)(f, "btnOK").Enabled)
                    sum.SetItemChecked(0, False)
                End Sub),
            Upon("Calculated Field",
                Sub(f)
                    ' With no field ticked, this type has nothing to work on, so OK is off again.
                    Assert.False(Find(Of Button)(f, "btnOK").Enabled)
                    Click(f, "btnCancel")
                End Sub))
        Assert.Equal("", total.DataSource)
    End Sub

    ''' <summary>
    ''' A file that fails to load as an image is reported, and both the preview and the object keep
    ''' the picture they had.
    ''' </summary>
    <Fact>
    Public Sub LogoDialogTellsOfAFileThatIsNoImage()
        Dim unreadable As String = IO.Path.Combine(IO.Path.GetTempPath(), "unreadable-logo.png")
        ' The file has a .png name but plain text inside, so loading it as an image fails.
        IO.File.WriteAllText(unreadable, "not a picture")
        Dim shown As New Bitmap(20, 20)
        Dim logo As CustomLogoObject = Placed(CustomLogoObject.CreateObject(), 0, 0, 100, 50)
        logo.BackgroundImage = shown
        Dim element As New CustomLogoControl
        element.InitializeWithObject(logo)

        Drive(AddressOf element.ModifyProperties,
            Upon("Logo Properties", Sub(f) Click(f, "btnSelectImage")),
            Upon("Open",
                Sub(f)
                    ' The Open dialog's file-name box is taken to be its only combo box with empty
                    ' text.
                    All(Of ComboBox)(f).Single(Function(c) c.Text = "").Text = unreadable
                    Dim open As Button = All(Of Button)(f).Single(Function(b) b.Text = "Open")
                    ' This is posted, so the step returns before the dialog acts on the file.
                    f.BeginInvoke(New MethodInvoker(AddressOf open.PerformClick))
                End Sub),
            Upon("Unable to Open", Sub(f) f.Close()),
            Upon("Logo Properties",
                Sub(f)
                    ' The preview still holds the old bitmap instance.
                    Assert.Same(shown, Find(Of PictureBox)(f, "pictPreview").Image)
                    Click(f, "btnCancel")
                End Sub))
        IO.File.Delete(unreadable)
        Assert.Same(shown, logo.BackgroundImage)
    End Sub

    ''' <summary>
    ''' The information message returns Yes when closed unticked, and No once its don't-show box is
    ''' ticked.
    ''' </summary>
    <Fact>
    Public Sub ButtonMessageAnswersNoOnceTicked()
        Dim answer As DialogResult

        Drive(Sub() answer = New DesignerButtonMessage().ShowDialog(), Upon("Designer Button Information",
            Sub(f)
                Assert.NotEqual("", Find(Of Label)(f, "lblGeneralInfo").Text)
                Click(f, "btnClose")
            End Sub))
        Assert.Equal(DialogResult.Yes, answer)

        Drive(Sub() answer = New DesignerButtonMessage().ShowDialog(), Upon("Designer Button Information",
            Sub(f)
                Find(Of CheckBox)(f, "chkDontShowMessage").Checked = True
                Click(f, "btnClose")
            End Sub))
        Assert.Equal(DialogResult.No, answer)
    End Sub

    ''' <summary>Runs one of the designer's context menu commands.</summary>
    Private Shared Sub Verb(ByVal designer As IDesigner, ByVal handler As String)
        ' Finds the designer's non-public instance handler by name and calls it with no sender and
        ' empty arguments, as a menu click would. An unknown name makes GetMethod return Nothing,
        ' so the call throws.
        designer.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(designer, New Object() {Nothing, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub DesignerCommandsActOnTheControl()
        ' This is a real design surface, so CreateComponent attaches the control's designer.
        Dim surface As New DesignSurface(GetType(Form))
        Dim host As IDesignerHost = CType(surface.GetService(GetType(IDesignerHost)), IDesignerHost)
        Dim display As Form = CType(host.RootComponent, Form)
        Dim heading As CustomLabelControl = CType(host.CreateComponent(GetType(CustomLabelControl)), CustomLabelControl)
        Dim title As CustomLabelObject = CustomLabelObject.CreateObject()
        title.Text = "Order"
        heading.InitializeWithObject(title)
        ' The plain label goes first, so heading starts at index 1 and each z-order move shows.
        display.Controls.AddRange(New Control() {New CustomLabelControl, heading})
        Dim designer As IDesigner = host.GetDesigner(heading)
        ' The host picks the library's own designer for this control.
        Assert.Equal("CALNELIA.Controls.ControlDesigner", designer.GetType().FullName)
        Dim raised As New List(Of String)
        AddHandler heading.CenterHorizontally, Sub() raised.Add("horizontally")
        AddHandler heading.CenterVertically, Sub() raised.Add("vertically")
        AddHandler heading.Delete, Sub() raised.Add("delete")

        Verb(designer, "OnBringToFront")
        Assert.Equal(0, display.Controls.GetChildIndex(heading))
        Verb(designer, "OnSendToBack")
        Assert.Equal(1, display.Controls.GetChildIndex(heading))
        Verb(designer, "OnCenterHorizontally")
        Verb(designer, "OnCenterVertically")
        ' These three commands raise events on the control, and the handlers record their order.
        Verb(designer, "OnDeleteControl")
        Assert.Equal({"horizontally", "vertically", "delete"}, raised)

        ' A double-click (the default action) and Modify Object Properties both open the dialog.
        For Each open As Action In {Sub() designer.DoDefaultAction(), Sub() Verb(designer, "OnModifyProperties")}
            Drive(open, Upon("Label Properties",
                Sub(f)
                    ' Each opening appends one "!", so two openings give "Order!!".
                    Find(Of TextBox)(f, "LabelTextDisplay").Text &= "!"
                    Click(f, "btnOK")
                End Sub))
        Next
        Assert.Equal("Order!!", heading.Text)
    End Sub
End Class
