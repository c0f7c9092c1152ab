' Edits one calculated field of a display: the user picks a calculation type, then fields, an
' operator, a value or a day count, and OK turns those choices into an expression string stored in
' the edited object's DataSource. The constructor fills the field lists from the display's
' controls and then parses any existing DataSource back into the controls. The Populate*GroupBox
' methods and SaveChangesToObject are mirror images, so the string formats written by one must
' stay in step with what the other parses. Between the two, a field is shown by its label text and
' stored as its bracketed data source name, with each conversion found by scanning
' mCurrentDisplay.Controls. CheckEnableOKButton runs on every edit and enables OK only when the
' chosen type has what it needs.
Namespace CALNELIA.Controls
Friend Class CustomCalculatedFieldProperties

    Inherits CALNELIA.Interfaces.FormBase

#Region " Class variables "
    ' Store the object associated with this form.
    Private mCustomCalculatedFieldObject As CALNELIA.Lib.Display.CustomCalculatedFieldObject
    ''' <summary>
    ''' The display whose controls are scanned for field objects; each control's Tag carries the
    ''' registered field object that supplies the label, data source and data type.
    ''' </summary>
    Private mCurrentDisplay As System.Windows.Forms.Form
#End Region

    ''' <summary>
    ''' Values equal the item indexes of cmbCalculationType and are compared directly with
    ''' SelectedIndex and stored as the object's CalculationType, so the order of the combo's items
    ''' must match this order.
    ''' </summary>
    Public Enum CalculationType
        MathFieldField = 0
        MathFieldValue = 1
        CombineFieldField = 2
        CombineFieldValue = 3
        SumNumericFields = 4
        DateBeforeAfter = 5
    End Enum

#Region " Constructors "

    ''' <summary>
    ''' The order matters: the designer controls must exist before they are moved, and the field
    ''' lists must be filled before PopulateFormWithObjectProperties sets combo text and checks list
    ''' items to match the saved expression.
    ''' </summary>
    Public Sub New(ByVal CurrentDisplay As Form, ByVal CustomCalculatedFieldObject As CALNELIA.Lib.Display.CustomCalculatedFieldObject)

        MyBase.New()
        InitializeComponent()
        mCustomCalculatedFieldObject = CustomCalculatedFieldObject

        ' Keep a reference to the current display to be able to obtain registered field information.
        mCurrentDisplay = CurrentDisplay

        ' set up initial form size and position
        Me.Width = 320
        Me.Height = 400

        ' Every calculation group box shares one spot, and only one is made visible at a time, so
        ' they can overlap in the designer.
        Dim DefaultLocation As New Point(8, 200)

        ' Move all calculation group boxes to the same location.
        For Each MyControl As Control In Me.Controls
            If TypeOf MyControl Is GroupBox And MyControl IsNot grpFieldProperties Then
                MyControl.Location = DefaultLocation
                MyControl.Text = "Build Your Calculation"
            End If
        Next

        ' Nothing is shown but the instructions until a type is chosen; a saved type chosen in
        ' PopulateFormWithObjectProperties shows its box through the selection handler.
        HideGroupBoxes()
        lblInstructions.Visible = True
        PopulateComboBoxes()
        PopulateFormWithObjectProperties()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns the same instance passed to the constructor, which OK edits in place; it is typed as
    ''' Object, so callers must cast it.
    ''' </summary>
    Public ReadOnly Property CalculatedFieldObject() As Object
        Get
            Return mCustomCalculatedFieldObject
        End Get
    End Property

#End Region

#Region " Control Events "

    ''' <summary>
    ''' A SelectedIndex of -1 matches no case and leaves every calculation box hidden, with the
    ''' instructions hidden as well.
    ''' </summary>
    Private Sub cmbCalculationType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCalculationType.SelectedIndexChanged
        CheckEnableOKButton()
        HideGroupBoxes()
        lblInstructions.Visible = False
        Select Case cmbCalculationType.SelectedIndex
            Case CalculationType.MathFieldField
                grpMathFieldField.Visible = True
            Case CalculationType.MathFieldValue
                grpMathFieldValue.Visible = True
            Case CalculationType.CombineFieldField
                grpConcatFieldField.Visible = True
            Case CalculationType.CombineFieldValue
                grpConcatFieldValue.Visible = True
            Case CalculationType.SumNumericFields
                grpSumNumericFields.Visible = True
            Case CalculationType.DateBeforeAfter
                grpDateBeforeAfter.Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' One handler for every input of every calculation box and the prompt, so any edit rechecks
    ''' whether OK may be enabled.
    ''' </summary>
    Private Sub OnComboBoxOrTextFieldChange(ByVal sender As Object, ByVal e As EventArgs) Handles calcMathFieldField_Field2.SelectedIndexChanged, calcMathFieldField_Operator.SelectedIndexChanged, calcMathFieldField_Field1.SelectedIndexChanged, calcMathFieldValue_Value_New.TextChanged, calcMathFieldValue_Operator.SelectedIndexChanged, calcMathFieldValue_Field.SelectedIndexChanged, calcCombineFieldField_Seperator.TextChanged, calcCombineFieldField_Field2.SelectedIndexChanged, calcCombineFieldField_Field1.SelectedIndexChanged, calcCombineFieldValue_Value.TextChanged, calcCombineFieldValue_Field.SelectedIndexChanged, txtPrompt.TextChanged, chkLBSumFields.SelectedIndexChanged, DateCalcDateField.SelectedIndexChanged
        CheckEnableOKButton()
    End Sub

    ''' <summary>
    ''' The IsHandleCreated guard matters because PopulateSumNumericFieldsGroupBox checks items from
    ''' the constructor, before the form has a handle, and BeginInvoke cannot run without one.
    ''' </summary>
    Private Sub chkLBSumFields_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles chkLBSumFields.ItemCheck
        ' A tick toggled on the selected item changes no selection, and the list takes the new
        ' state only after this event, so the check runs once it has.
        If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf CheckEnableOKButton))
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hide rather than Close, with DialogResult set to OK, leaves the form and its edited object
    ''' for the caller to read.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Save the changes to the object.
        SaveChangesToObject()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()

    End Sub

    ''' <summary>
    ''' ShowDialog's result is not checked; the sample is replaced only when the dialog's Font is a
    ''' different object from the label's own.
    ''' </summary>
    Private Sub btnDataFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataFont.Click
        Dim MyDialog As New FontDialog
        MyDialog.Font = lblSampleFontForData.Font
        MyDialog.ShowDialog()
        ' The sample label keeps the font until OK writes it to the object.
        If MyDialog.Font IsNot lblSampleFontForData.Font Then
            lblSampleFontForData.Font = MyDialog.Font
            lblSampleFontForData.Text = MyDialog.Font.Name
        End If
    End Sub

    Private Sub btnPromptFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPromptFont.Click
        Dim MyDialog As New FontDialog
        MyDialog.Font = lblSampleFontForPrompt.Font
        MyDialog.ShowDialog()
        If MyDialog.Font IsNot lblSampleFontForPrompt.Font Then
            lblSampleFontForPrompt.Font = MyDialog.Font
            lblSampleFontForPrompt.Text = MyDialog.Font.Name
        End If
    End Sub

    ''' <summary>
    ''' The help file is given as a relative path and opened at the examples topic.
    ''' </summary>
    Private Sub llblViewExamples_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblViewExamples.LinkClicked
        Help.ShowHelp(Me, "Documentation\Database_Oasis_Help.chm", HelpNavigator.Topic, "Calculated_Field_Examples.htm")
    End Sub

    ''' <summary>
    ''' Only the FieldFirst button's CheckedChanged is handled; it fires when that button is cleared
    ''' as well as when it is set, so the Else branch lays out value-first. Swapping the combo and
    ''' text box places the operands left to right in the same order SaveChangesToObject writes
    ''' them.
    ''' </summary>
    Private Sub MathFieldValueRadioButtonChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnMathFieldValue_FieldFirst.CheckedChanged
        Dim LabelPoint1 As New Point(5, 32)
        Dim LabelPoint2 As New Point(172, 32)
        Dim FieldPoint As New Point(8, 48)
        Dim ValuePoint As New Point(176, 49)
        If rbtnMathFieldValue_FieldFirst.Checked Then
            lblMathFieldValueField.Location = LabelPoint1
            calcMathFieldValue_Field.Location = FieldPoint
            lblMathFieldValue_Value.Location = LabelPoint2
            calcMathFieldValue_Value_New.Location = ValuePoint
        Else
            lblMathFieldValueField.Location = LabelPoint2
            calcMathFieldValue_Field.Location = ValuePoint
            lblMathFieldValue_Value.Location = LabelPoint1
            calcMathFieldValue_Value_New.Location = FieldPoint
        End If
    End Sub
    ''' <summary>
    ''' Same swap as MathFieldValueRadioButtonChanged, for the combine-with-text box, so the
    ''' on-screen order matches the order the field and text are saved in.
    ''' </summary>
    Private Sub CombineTextFieldValueRadioButtonChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbtnCombineFieldValue_FieldFirst.CheckedChanged
        Dim LabelPoint1 As New Point(8, 24)
        Dim LabelPoint2 As New Point(150, 24)
        Dim FieldPoint As New Point(8, 40)
        Dim ValuePoint As New Point(150, 40)
        If rbtnCombineFieldValue_FieldFirst.Checked Then
            lblCombineFieldValue_Field1.Location = LabelPoint1
            calcCombineFieldValue_Field.Location = FieldPoint
            lblCombineFieldValue_Value.Location = LabelPoint2
            calcCombineFieldValue_Value.Location = ValuePoint
        Else
            lblCombineFieldValue_Field1.Location = LabelPoint2
            calcCombineFieldValue_Field.Location = ValuePoint
            lblCombineFieldValue_Value.Location = LabelPoint1
            calcCombineFieldValue_Value.Location = FieldPoint
        End If
    End Sub
#End Region

#Region " Customer Property Population "

    ''' <summary>
    ''' An empty LabelText is treated as a new field: Cancel and the control box are removed, so the
    ''' dialog can be left only through OK.
    ''' </summary>
    Private Sub PopulateFormWithObjectProperties()
        If mCustomCalculatedFieldObject.LabelText = "" Then
            btnCancel.Enabled = False
            Me.ControlBox = False
        End If
        With Me.mCustomCalculatedFieldObject
            txtPrompt.Text = .LabelText
            cbkDisplayPrompt.Checked = .LabelVisible
            lblSampleFontForData.Text = .TextFieldFont.Name
            lblSampleFontForData.Font = .TextFieldFont
            lblSampleFontForPrompt.Text = .LabelFont.Name
            lblSampleFontForPrompt.Font = .LabelFont
            ' With an empty DataSource no type is selected, and the instructions stay until the
            ' user picks one.
            If (Len(.DataSource) > 0) Then
                Select Case .CalculationType
                    Case CalculationType.CombineFieldField
                        PopulateCombineFieldFieldGroupBox()
                    Case CalculationType.CombineFieldValue
                        PopulateCombineFieldValueGroupBox()
                    Case CalculationType.MathFieldField
                        PopulateMathFieldFieldGroupBox()
                    Case CalculationType.MathFieldValue
                        PopulateMathFieldValueGroupBox()
                    Case CalculationType.SumNumericFields
                        PopulateSumNumericFieldsGroupBox()
                    Case CalculationType.DateBeforeAfter
                        PopulateDateBeforeAfterGroupBox()
                End Select
                ' The type is selected only after its box is filled, so the selection handler's OK
                ' check sees the restored values.
                cmbCalculationType.SelectedIndex = mCustomCalculatedFieldObject.CalculationType
                Me.Invalidate()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Parses the format SaveChangesToObject writes for dates, e.g. "DateAdd(day, -14, [Due])": "["
    ''' is at 19, so Spot1 is 20, "]" is at 23, so Spot2 is 3 and the field name is "Due".
    ''' </summary>
    Private Sub PopulateDateBeforeAfterGroupBox()

        Dim TempFieldName As String
        Dim TempLabelText As String

        'DateAdd(day,-14, DateField)
        Dim DataSource As String = mCustomCalculatedFieldObject.DataSource

        Dim Spot1 As Integer = InStr(DataSource, "[") + 1
        Dim Spot2 As Integer = InStr(DataSource, "]") - Spot1
        TempFieldName = Mid(DataSource, Spot1, Spot2)
        TempLabelText = GetFieldLabelFromFieldName(TempFieldName)
        DateCalcDateField.Text = TempLabelText

        ' Set the before / after selection and the number of days.
        Dim days As Int32 = CInt(DataSource.Split(","c)(1))

        ' The second comma-separated piece, " -14" in the example, gives -14, so "Days Before" is
        ' chosen and the spin box shows 14; a count of zero is shown as "Days Before".
        If days <= 0 Then
            DateCalcBeforeAfter.Text = "Days Before"
        Else
            DateCalcBeforeAfter.Text = "Days After"
        End If
        DateCalcDaysSpin.Value = Math.Abs(days)

    End Sub


    ''' <summary>
    ''' Parses "[A] + 'sep' + [B]". For "[First] + ', ' + [Last]", the first name is "First", and
    ''' the separator is taken from position 12, just past the first apostrophe, with length 14 - 12
    ''' = 2, giving ", ".
    ''' </summary>
    Private Sub PopulateCombineFieldFieldGroupBox()
        Dim TempFieldName1 As String
        Dim TempFieldName2 As String
        Dim TempLabelText1 As String
        Dim TempLabelText2 As String
        Dim SeperatorText As String
        Dim SeperatorStart As Integer
        Dim SeperatorLength As Integer

        ' Grab the data source object from the data source of the object.
        Dim DataSource As String = mCustomCalculatedFieldObject.DataSource

        ' Get the first field name and the seperator text.
        Dim Spot1 As Integer = InStr(DataSource, "[") + 1
        Dim Spot2 As Integer = InStr(DataSource, "]") - Spot1
        TempFieldName1 = Mid(DataSource, Spot1, Spot2)
        SeperatorStart = InStr(DataSource, "'") + 1
        SeperatorLength = InStrRev(DataSource, "'") - SeperatorStart
        SeperatorText = Mid(DataSource, SeperatorStart, SeperatorLength)
        ' Undoes the quote doubling SaveChangesToObject applies, so "it''s" returns to "it's".
        SeperatorText = Replace(SeperatorText, "''", "'")

        ' Searching from Spot1, just past the first "[", finds the second "["; in the example it
        ' is at 18, so the second name is read from 19 for 4 characters, giving "Last".
        Dim Spot3 As Integer = InStr(Spot1, DataSource, "[") + 1
        Dim Spot4 As Integer = InStr(Spot3, DataSource, "]") - Spot3
        TempFieldName2 = Mid(DataSource, Spot3, Spot4)


        TempLabelText1 = GetFieldLabelFromFieldName(TempFieldName1)
        TempLabelText2 = GetFieldLabelFromFieldName(TempFieldName2)
        calcCombineFieldField_Field1.Text = TempLabelText1
        calcCombineFieldField_Seperator.Text = SeperatorText

        calcCombineFieldField_Field2.Text = TempLabelText2


    End Sub
    ''' <summary>
    ''' Parses either "[F] + 'text'" or "'text' + [F]"; the text runs from just past the first
    ''' apostrophe to just before the last one.
    ''' </summary>
    Private Sub PopulateCombineFieldValueGroupBox()
        Dim TempFieldName As String
        Dim TempLabelText As String
        Dim SecondValueText As String
        Dim SecondValueStart As Integer
        Dim SecondValueLength As Integer

        ' Grab the data source object from the data source of the object.
        Dim DataSource As String = mCustomCalculatedFieldObject.DataSource

        ' Get First Object Field Name

        Dim Spot1 As Integer = InStr(DataSource, "[") + 1
        Dim Spot2 As Integer = InStr(DataSource, "]") - Spot1
        TempFieldName = Mid(DataSource, Spot1, Spot2)
        SecondValueStart = InStr(DataSource, "'") + 1

        ' Get second object text data.
        Dim CharacterPosition As Integer = 0
        ' Walks back from the end to find the last apostrophe, which closes the quoted text.
        For I As Integer = DataSource.Length To 0 Step -1
            If Mid(DataSource, I, 1) = "'" Then
                CharacterPosition = I
                Exit For
            End If
        Next
        SecondValueLength = CharacterPosition - SecondValueStart
        SecondValueText = Mid(DataSource, SecondValueStart, SecondValueLength)
        SecondValueText = Replace(SecondValueText, "''", "'")

        TempLabelText = GetFieldLabelFromFieldName(TempFieldName)
        calcCombineFieldValue_Field.Text = TempLabelText
        calcCombineFieldValue_Value.Text = SecondValueText

        ' Compares positions to restore the order: for "'Mr ' + [Name]" the text starts at 2 and
        ' the field name at 10, so text-first is chosen.
        If Spot1 < SecondValueStart Then
            rbtnCombineFieldValue_FieldFirst.Checked = True
        Else
            rbtnCombineFieldValue_TextFirst.Checked = True
        End If


    End Sub

    ''' <summary>
    ''' Parses "[A] op [B]". For "[Qty] * [Price]", the first name starts at 2 with length 3, and
    ''' the second starts at 10 with length 5.
    ''' </summary>
    Private Sub PopulateMathFieldFieldGroupBox()
        Dim TempFieldName1 As String
        Dim TempFieldName2 As String
        Dim TempLabelText1 As String
        Dim TempLabelText2 As String
        Dim DataSource As String = mCustomCalculatedFieldObject.DataSource
        Dim OperatorText As String

        'Find First Field, need entire datasource to determine field location
        Dim FirstFieldStart As Integer = InStr(DataSource, "[") + 1
        Dim FirstFieldLength As Integer = InStr(DataSource, "]") - FirstFieldStart
        TempFieldName1 = Mid(DataSource, FirstFieldStart, FirstFieldLength)

        'Find Second Field, need entire datasource to determine field location
        Dim SecondFieldStart As Integer = InStr(FirstFieldStart, DataSource, "[") + 1
        Dim SecondFieldLength As Integer = InStr(SecondFieldStart, DataSource, "]") - SecondFieldStart
        TempFieldName2 = Mid(DataSource, SecondFieldStart, SecondFieldLength)

        'Get operator in between fields
        Dim OperatorStart As Integer = FirstFieldStart + FirstFieldLength + 1
        Dim OperatorLength As Integer = SecondFieldStart - 1 - OperatorStart
        OperatorText = Trim(Mid(DataSource, OperatorStart, OperatorLength))

        ' Convert the field names to labels.
        TempLabelText1 = GetFieldLabelFromFieldName(TempFieldName1)
        TempLabelText2 = GetFieldLabelFromFieldName(TempFieldName2)
        calcMathFieldField_Field1.Text = TempLabelText1
        calcMathFieldField_Field2.Text = TempLabelText2

        ' Set the operator.
        For I As Integer = 0 To calcMathFieldField_Operator.Items.Count - 1
            If InStr(CStr(calcMathFieldField_Operator.Items(I)), OperatorText) > 0 Then
                calcMathFieldField_Operator.SelectedIndex = I
            End If
        Next
    End Sub

    ''' <summary>
    ''' Parses "[F] op n" or "n op [F]". The operator is the first of " + ", " - ", " * " found, and
    ''' " / " otherwise; a hyphen in the field name would only match if it had a space on each side.
    ''' </summary>
    Private Sub PopulateMathFieldValueGroupBox()
        Dim TempFieldName As String
        Dim TempLabelText As String
        Dim FieldText As String
        Dim MyDelinator As Int32
        Dim MyOperatorText As String
        Dim MyValue As String
        Dim MySFValue As String
        Dim DataSource As String = mCustomCalculatedFieldObject.DataSource
        If InStr(DataSource, " + ") > 0 Then
            MyDelinator = InStr(DataSource, " + ")
            MyOperatorText = " + "
        ElseIf InStr(DataSource, " - ") > 0 Then
            MyDelinator = InStr(DataSource, " - ")
            MyOperatorText = " - "
        ElseIf InStr(DataSource, " * ") > 0 Then
            MyDelinator = InStr(DataSource, " * ")
            MyOperatorText = " * "
        Else
            MyDelinator = InStr(DataSource, " / ")
            MyOperatorText = " / "
        End If

        ' For "[Price] * 1.5", the delimiter is at 8, the left side is characters 1 to 7,
        ' "[Price]", and the right side starts at 11, "1.5"; the overlong length passed to Mid is
        ' clipped to the string's end.
        MyValue = Mid(DataSource, 1, MyDelinator - 1)
        MySFValue = Mid(DataSource, MyDelinator + 3, Len(DataSource) - MyDelinator + 3)

        Dim MyNum As String
        If IsNumeric(MyValue) Then
            MyNum = MyValue
            ' Whichever side is not numeric is the bracketed field.
            FieldText = MySFValue
            rbtnMathFieldValue_ValueFirst.Checked = True
        Else
            MyNum = MySFValue
            FieldText = MyValue
            rbtnMathFieldValue_FieldFirst.Checked = True
        End If

        ' We currently only use math with fields so it will always start with "["
        TempFieldName = Mid(FieldText, 2, Len(FieldText) - 2)

        ' Convert the field name to a label.
        TempLabelText = GetFieldLabelFromFieldName(TempFieldName)
        calcMathFieldValue_Field.Text = TempLabelText

        calcMathFieldValue_Value_New.Text = MyNum

        ' Set the operator.
        For I As Integer = 0 To calcMathFieldField_Operator.Items.Count - 1
            If InStr(CStr(calcMathFieldValue_Operator.Items(I)), Trim(MyOperatorText)) > 0 Then
                calcMathFieldValue_Operator.SelectedIndex = I
            End If
        Next
    End Sub

    ''' <summary>
    ''' Collects every bracketed name in a sum such as "[A] + [B] + [C]", then checks each list item
    ''' whose label matches; a name with no matching item is skipped.
    ''' </summary>
    Private Sub PopulateSumNumericFieldsGroupBox()
        Dim Fields As System.Collections.ArrayList

        ' Grab the data source object from the data source of the object.
        Dim DataSource As String = mCustomCalculatedFieldObject.DataSource

        ' Collect the field names between the brackets of the data source.
        Fields = New System.Collections.ArrayList
        Dim Spot1 As Integer = InStr(DataSource, "[") + 1
        Dim Spot2 As Integer = InStr(DataSource, "]") - Spot1
        Dim CurrentPosition As Integer = Spot1
        Fields.Add(Mid(DataSource, Spot1, Spot2))
        ' Each search starts one past the last "[" found, so each bracket pair is read once, and
        ' the loop stops when no "[" is left.
        Do While InStr(CurrentPosition + 1, DataSource, "[") > 0
            Spot1 = InStr(CurrentPosition + 1, DataSource, "[") + 1
            Spot2 = InStr(Spot1, DataSource, "]") - Spot1
            Fields.Add(Mid(DataSource, Spot1, Spot2))
            CurrentPosition = Spot1
        Loop

        Dim TempLabelText As String
        For I As Integer = 0 To Fields.Count - 1
            ' Get the label text based on the field name.
            TempLabelText = GetFieldLabelFromFieldName(CStr(Fields(I)))

            ' Check the box of the matching field.
            For J As Integer = 0 To chkLBSumFields.Items.Count - 1
                If chkLBSumFields.Items(J).ToString = TempLabelText Then
                    chkLBSumFields.SetItemChecked(J, True)
                End If
            Next
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Writes the chosen type's expression and the shared properties into the object; the
    ''' expression formats here are exactly what the Populate*GroupBox methods parse back.
    ''' </summary>
    Private Sub SaveChangesToObject()

        Dim FieldName1 As String
        Dim FieldName2 As String
        Dim FinalText As String

        Select Case cmbCalculationType.SelectedIndex
            Case CalculationType.MathFieldField ' Math field / field
                ' Convert labels back to field names.
                FieldName1 = GetFieldNameFromFieldLabel(calcMathFieldField_Field1.Text)
                FieldName2 = GetFieldNameFromFieldLabel(calcMathFieldField_Field2.Text)

                ' Get what the user set as the operator.
                With calcMathFieldField_Operator
                    ' Save the data source with the new entries.
                    If InStr(.Text, "+") > 0 Then
                        mCustomCalculatedFieldObject.DataSource = FieldName1 & " + " & FieldName2
                    ElseIf InStr(.Text, "-") > 0 Then
                        mCustomCalculatedFieldObject.DataSource = FieldName1 & " - " & FieldName2
                    ElseIf InStr(.Text, "*") > 0 Then
                        mCustomCalculatedFieldObject.DataSource = FieldName1 & " * " & FieldName2
                    Else
                        mCustomCalculatedFieldObject.DataSource = FieldName1 & " / " & FieldName2
                    End If
                End With

            Case CalculationType.MathFieldValue ' Math field / value
                ' Convert label back to field name.
                FieldName1 = GetFieldNameFromFieldLabel(calcMathFieldValue_Field.Text)
                ' The value is saved trimmed; CheckEnableOKButton has already required it to be
                ' numeric.
                FinalText = Trim(calcMathFieldValue_Value_New.Text)

                ' Get what the user set as the operator.
                With calcMathFieldValue_Operator
                    ' Save the data source with the new entries.
                    If InStr(.Text, "+") > 0 Then
                        If rbtnMathFieldValue_FieldFirst.Checked Then
                            mCustomCalculatedFieldObject.DataSource = FieldName1 & " + " & FinalText

                        Else : mCustomCalculatedFieldObject.DataSource = FinalText & " + " & FieldName1
                        End If
                    ElseIf InStr(.Text, "-") > 0 Then
                        If rbtnMathFieldValue_FieldFirst.Checked Then
                            mCustomCalculatedFieldObject.DataSource = FieldName1 & " - " & FinalText
                        Else : mCustomCalculatedFieldObject.DataSource = FinalText & " - " & FieldName1
                        End If
                    ElseIf InStr(.Text, "*") > 0 Then
                        If rbtnMathFieldValue_FieldFirst.Checked Then
                            mCustomCalculatedFieldObject.DataSource = FieldName1 & " * " & FinalText
                        Else : mCustomCalculatedFieldObject.DataSource = FinalText & " * " & FieldName1
                        End If
                    ElseIf rbtnMathFieldValue_FieldFirst.Checked Then
                        mCustomCalculatedFieldObject.DataSource = FieldName1 & " / " & FinalText
                    Else : mCustomCalculatedFieldObject.DataSource = FinalText & " / " & FieldName1
                    End If
                End With

            Case CalculationType.CombineFieldField ' Combine field / field 
                ' Note: This uses an " + " operator for combining the fields.
                FieldName1 = GetFieldNameFromFieldLabel(calcCombineFieldField_Field1.Text)
                FieldName2 = GetFieldNameFromFieldLabel(calcCombineFieldField_Field2.Text)
                ' Quotes in the separator are doubled so the single-quoted literal stays intact,
                ' e.g. it's becomes 'it''s'.
                mCustomCalculatedFieldObject.DataSource = FieldName1 & " + '" & Replace(calcCombineFieldField_Seperator.Text, "'", "''") & "' + " & FieldName2

            Case CalculationType.CombineFieldValue ' Combine field / value
                ' Note: This uses an " + " operator for combining the field and text string.
                FieldName1 = GetFieldNameFromFieldLabel(calcCombineFieldValue_Field.Text)
                ' The text may be empty, which saves "[F] + ''".
                FinalText = calcCombineFieldValue_Value.Text
                FinalText = Replace(FinalText, "'", "''")
                ' Save the data source with the new entries.
                If rbtnCombineFieldValue_FieldFirst.Checked Then
                    mCustomCalculatedFieldObject.DataSource = FieldName1 & " + '" & FinalText & "'"
                Else
                    mCustomCalculatedFieldObject.DataSource = "'" & FinalText & "' + " & FieldName1
                End If
            Case CalculationType.SumNumericFields ' Sum numeric fields.
                FinalText = ""
                ' OK is only enabled with at least one checked item, so the string built here is
                ' never empty when it is trimmed.
                For Each TempText As String In chkLBSumFields.CheckedItems
                    FinalText += GetFieldNameFromFieldLabel(TempText) & " + "
                Next
                ' Cuts two of the three characters of the last " + ": "[A] + [B] + " becomes "[A]
                ' + [B] ", keeping one trailing space.
                FinalText = Mid(FinalText, 1, Len(FinalText) - 2)
                mCustomCalculatedFieldObject.DataSource = FinalText
            Case CalculationType.DateBeforeAfter ' Date before / after.
                FieldName1 = GetFieldNameFromFieldLabel(DateCalcDateField.Text)
                ' "Days Before" writes a negative count, e.g. 14 days before Due gives
                ' "DateAdd(day, -14, [Due])"; the comma spacing matches the Split in
                ' PopulateDateBeforeAfterGroupBox.
                If UCase(DateCalcBeforeAfter.Text).Contains("BEFORE") Then
                    mCustomCalculatedFieldObject.DataSource = "DateAdd(day, -" & DateCalcDaysSpin.Value.ToString & ", " & FieldName1 & ")"
                Else
                    mCustomCalculatedFieldObject.DataSource = "DateAdd(day, " & DateCalcDaysSpin.Value.ToString & ", " & FieldName1 & ")"
                End If
        End Select

        ' Save the object's other properties.
        With mCustomCalculatedFieldObject
            .LabelVisible = cbkDisplayPrompt.Checked
            .LabelText = txtPrompt.Text
            .LabelFont = lblSampleFontForPrompt.Font
            .TextFieldFont = lblSampleFontForData.Font
            ' The type is stored as the combo index, which PopulateFormWithObjectProperties
            ' selects again on the next load.
            .CalculationType = cmbCalculationType.SelectedIndex
        End With

    End Sub

#Region " Populate Combo Boxes "

    ''' <summary>
    ''' Only the form's top-level controls are examined; grpFieldProperties is never hidden.
    ''' </summary>
    Private Sub HideGroupBoxes()
        For Each MyControl As Control In Me.Controls
            If TypeOf MyControl Is GroupBox And MyControl IsNot grpFieldProperties Then
                MyControl.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each list gets the label texts of the display's fields that allow calculated use and are not
    ''' label controls. Text fields can only be combined; decimal fields can be combined, used in
    ''' math and summed; date-time fields go only to the date list, and any other data type is left
    ''' out.
    ''' </summary>
    Private Sub PopulateComboBoxes()

        ' Iterate through the objects on the current display form and add the registered
        ' data fields to the combo boxes.
        For Each MyObject As System.Windows.Forms.Control In mCurrentDisplay.Controls
            Dim CustomObject As CALNELIA.Lib.ControlBase = MyObject.Tag

            ' All of the fields on the form are registered in the data module, so they are objects,
            ' control objects and not labels. Only add those objects that are data elements.
            If TypeOf CustomObject Is CALNELIA.Lib.ControlBase _
                AndAlso CustomObject.AllowUseInCalculatedField And Not TypeOf MyObject Is CustomLabelControl _
                AndAlso CustomObject.AllowUseInCalculatedField Then
                Dim LabelObject As CALNELIA.Lib.ControlBaseWithLabel = CustomObject
                ' The data type name is upper-cased, so the case of the stored name does not
                ' matter.
                Select Case UCase(CustomObject.VistaDBDataType)
                    Case "VARCHAR"
                        calcCombineFieldField_Field1.Items.Add(LabelObject.LabelText)
                        calcCombineFieldField_Field2.Items.Add(LabelObject.LabelText)
                        calcCombineFieldValue_Field.Items.Add(LabelObject.LabelText)
                    Case "DECIMAL"
                        calcCombineFieldField_Field1.Items.Add(LabelObject.LabelText)
                        calcCombineFieldField_Field2.Items.Add(LabelObject.LabelText)
                        calcCombineFieldValue_Field.Items.Add(LabelObject.LabelText)
                        calcMathFieldField_Field1.Items.Add(LabelObject.LabelText)
                        calcMathFieldField_Field2.Items.Add(LabelObject.LabelText)
                        calcMathFieldValue_Field.Items.Add(LabelObject.LabelText)
                        chkLBSumFields.Items.Add(LabelObject.LabelText)
                    Case "DATETIME"
                        DateCalcDateField.Items.Add(LabelObject.LabelText)
                End Select
                LabelObject = Nothing
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' OK enables once a name, a type and what that type needs are chosen.
    ''' </summary>
    Private Sub CheckEnableOKButton()

        ' Check all fields for complete entries and enable/disable OK button.

        If txtPrompt.TextLength = 0 Then
            btnOK.Enabled = False
            Exit Sub
        End If
        ' With no type chosen, the text is empty, and OK stays disabled whatever else is filled.
        If cmbCalculationType.Text = "" Then
            btnOK.Enabled = False
            Exit Sub

        End If

        Select Case cmbCalculationType.SelectedIndex
            Case CalculationType.CombineFieldField ' Combine fields.
                If Len(calcCombineFieldField_Field1.Text) = 0 Or Len(calcCombineFieldField_Field2.Text) = 0 Then
                    btnOK.Enabled = False
                    Exit Sub
                End If
            Case CalculationType.CombineFieldValue ' Combine fields and value.
                ' Only the field is required here; empty text is allowed and is saved as an empty
                ' quoted literal.
                If Len(calcCombineFieldValue_Field.Text) = 0 Then
                    btnOK.Enabled = False
                    Exit Sub
                End If
            Case CalculationType.MathFieldField
                If Len(calcMathFieldField_Field1.Text) = 0 Or Len(calcMathFieldField_Field2.Text) = 0 Or Len(calcMathFieldField_Operator.Text) = 0 Then
                    btnOK.Enabled = False
                    Exit Sub
                End If
            Case CalculationType.MathFieldValue
                ' The value must be a number, as a reload takes the side that is not numeric as the
                ' field.
                If Len(calcMathFieldValue_Field.Text) = 0 Or Not IsNumeric(calcMathFieldValue_Value_New.Text) Or Len(calcMathFieldValue_Operator.Text) = 0 Then
                    btnOK.Enabled = False
                    Exit Sub
                End If
            Case CalculationType.SumNumericFields
                If chkLBSumFields.CheckedItems.Count = 0 Then
                    btnOK.Enabled = False
                    Exit Sub
                End If
            ' Only the field is checked; the day count always has a value from its spin box.
            Case CalculationType.DateBeforeAfter
                If Len(DateCalcDateField.Text) = 0 Then
                    btnOK.Enabled = False
                    Exit Sub
                End If
        End Select
        ' Reached only when every check for the chosen type has passed.
        btnOK.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns the first display control whose field object's label equals FieldLabel, as "[" &amp;
    ''' DataSource &amp; "]", e.g. label Price with source Price gives "[Price]"; with no match it
    ''' returns Nothing.
    ''' </summary>
    Private Function GetFieldNameFromFieldLabel(ByVal FieldLabel As String) As String
        ' Get the field name of the item with the selected text name by searching all objects on
        ' the current display.
        For Each MyObject As Control In mCurrentDisplay.Controls
            ' Only objects registered in the data module have field properties associated with them.
            If TypeOf MyObject.Tag Is CALNELIA.Lib.ControlBase AndAlso CType(MyObject.Tag, CALNELIA.Lib.ControlBase).LabelText = FieldLabel Then
                Return "[" & CType(MyObject.Tag, CALNELIA.Lib.ControlBase).DataSource & "]"
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The reverse of GetFieldNameFromFieldLabel: FieldName must be given without brackets, and
    ''' only subclasses of ControlBaseWithLabel are searched. With no match it returns Nothing,
    ''' which leaves the receiving combo's text empty.
    ''' </summary>
    Private Function GetFieldLabelFromFieldName(ByVal FieldName As String) As String
        ' Get the label text of the item with the given field name by searching all objects on
        ' the current display.
        For Each MyObject As Control In mCurrentDisplay.Controls
            ' Find the object from the field name, then return its label text.
            If MyObject.Tag IsNot Nothing AndAlso CType(MyObject.Tag, CALNELIA.Lib.ControlBase).GetType().IsSubclassOf(GetType(CALNELIA.Lib.ControlBaseWithLabel)) AndAlso CType(MyObject.Tag, CALNELIA.Lib.ControlBaseWithLabel).DataSource = FieldName Then
                Return CType(MyObject.Tag, CALNELIA.Lib.ControlBaseWithLabel).LabelText
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the type of the display control itself, not of its Tag, for the first subclass of
    ''' CustomStringDisplayObject whose data source equals FieldName, or Nothing if none matches.
    ''' </summary>
    Private Function GetControlTypeFromFieldName(ByVal FieldName As String) As System.Type
        ' Get the control type of the object with the selected field name by searching all objects on
        ' the current display.
        For Each MyObject As Control In mCurrentDisplay.Controls
            ' Only objects that inherit from the CustomStringDisplayObject have data sources.
            If MyObject.Tag IsNot Nothing AndAlso CType(MyObject.Tag, CALNELIA.Lib.ControlBase).GetType().IsSubclassOf(GetType(CALNELIA.Lib.Display.CustomStringDisplayObject)) AndAlso CType(MyObject.Tag, CALNELIA.Lib.Display.CustomStringDisplayObject).DataSource = FieldName Then
                Return MyObject.GetType
            End If
        Next
        Return Nothing
    End Function
End Class
End Namespace
