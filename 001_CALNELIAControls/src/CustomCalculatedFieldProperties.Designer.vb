Namespace CALNELIA.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomCalculatedFieldProperties
    Inherits CALNELIA.Interfaces.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpFieldProperties = New System.Windows.Forms.GroupBox
        Me.cbkDisplayPrompt = New System.Windows.Forms.CheckBox
        Me.txtPrompt = New System.Windows.Forms.TextBox
        Me.lblSampleFontForPrompt = New System.Windows.Forms.Label
        Me.lblSampleFontForData = New System.Windows.Forms.Label
        Me.lblFontForPrompt = New System.Windows.Forms.Label
        Me.lblFontForData = New System.Windows.Forms.Label
        Me.lblFieldName = New System.Windows.Forms.Label
        Me.btnPromptFont = New System.Windows.Forms.Button
        Me.btnDataFont = New System.Windows.Forms.Button
        Me.grpMathFieldField = New System.Windows.Forms.GroupBox
        Me.lblSecondNumericField = New System.Windows.Forms.Label
        Me.lblOperator1 = New System.Windows.Forms.Label
        Me.lblFirstNumericField = New System.Windows.Forms.Label
        Me.calcMathFieldField_Field2 = New System.Windows.Forms.ComboBox
        Me.calcMathFieldField_Operator = New System.Windows.Forms.ComboBox
        Me.calcMathFieldField_Field1 = New System.Windows.Forms.ComboBox
        Me.grpMathFieldValue = New System.Windows.Forms.GroupBox
        Me.calcMathFieldValue_Value_New = New DevExpress.XtraEditors.TextEdit
        Me.rbtnMathFieldValue_ValueFirst = New System.Windows.Forms.RadioButton
        Me.rbtnMathFieldValue_FieldFirst = New System.Windows.Forms.RadioButton
        Me.lblMathFieldValue_Value = New System.Windows.Forms.Label
        Me.lblOperator = New System.Windows.Forms.Label
        Me.lblMathFieldValueField = New System.Windows.Forms.Label
        Me.calcMathFieldValue_Operator = New System.Windows.Forms.ComboBox
        Me.calcMathFieldValue_Field = New System.Windows.Forms.ComboBox
        Me.grpConcatFieldField = New System.Windows.Forms.GroupBox
        Me.calcCombineFieldField_Seperator = New System.Windows.Forms.TextBox
        Me.lbl_CFF_Field2 = New System.Windows.Forms.Label
        Me.lbl_CFF_Seperator = New System.Windows.Forms.Label
        Me.lbl_CFF_Field1 = New System.Windows.Forms.Label
        Me.calcCombineFieldField_Field2 = New System.Windows.Forms.ComboBox
        Me.calcCombineFieldField_Field1 = New System.Windows.Forms.ComboBox
        Me.grpConcatFieldValue = New System.Windows.Forms.GroupBox
        Me.calcCombineFieldValue_Value = New System.Windows.Forms.TextBox
        Me.lblCombineFieldValue_Value = New System.Windows.Forms.Label
        Me.lblCombineFieldValue_Field1 = New System.Windows.Forms.Label
        Me.rbtnCombineFieldValue_TextFirst = New System.Windows.Forms.RadioButton
        Me.rbtnCombineFieldValue_FieldFirst = New System.Windows.Forms.RadioButton
        Me.calcCombineFieldValue_Field = New System.Windows.Forms.ComboBox
        Me.cmbCalculationType = New System.Windows.Forms.ComboBox
        Me.lblInstructions = New System.Windows.Forms.Label
        Me.llblViewExamples = New System.Windows.Forms.LinkLabel
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpSumNumericFields = New System.Windows.Forms.GroupBox
        Me.lblSelectFieldsToSum = New System.Windows.Forms.Label
        Me.chkLBSumFields = New System.Windows.Forms.CheckedListBox
        Me.ContextHelp = New System.Windows.Forms.HelpProvider
        Me.grpDateBeforeAfter = New System.Windows.Forms.GroupBox
        Me.DateCalcInstructionsLabel = New System.Windows.Forms.Label
        Me.DateCalcDateFieldLabel = New System.Windows.Forms.Label
        Me.DateCalcBeforeAfterLabel = New System.Windows.Forms.Label
        Me.DateCalcNumDaysLabel = New System.Windows.Forms.Label
        Me.DateCalcDateField = New System.Windows.Forms.ComboBox
        Me.DateCalcBeforeAfter = New System.Windows.Forms.ComboBox
        Me.DateCalcDaysSpin = New DevExpress.XtraEditors.SpinEdit
        Me.grpFieldProperties.SuspendLayout()
        Me.grpMathFieldField.SuspendLayout()
        Me.grpMathFieldValue.SuspendLayout()
        CType(Me.calcMathFieldValue_Value_New.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpConcatFieldField.SuspendLayout()
        Me.grpConcatFieldValue.SuspendLayout()
        Me.grpSumNumericFields.SuspendLayout()
        Me.grpDateBeforeAfter.SuspendLayout()
        CType(Me.DateCalcDaysSpin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpFieldProperties
        '
        Me.grpFieldProperties.Controls.Add(Me.cbkDisplayPrompt)
        Me.grpFieldProperties.Controls.Add(Me.txtPrompt)
        Me.grpFieldProperties.Controls.Add(Me.lblSampleFontForPrompt)
        Me.grpFieldProperties.Controls.Add(Me.lblSampleFontForData)
        Me.grpFieldProperties.Controls.Add(Me.lblFontForPrompt)
        Me.grpFieldProperties.Controls.Add(Me.lblFontForData)
        Me.grpFieldProperties.Controls.Add(Me.lblFieldName)
        Me.grpFieldProperties.Controls.Add(Me.btnPromptFont)
        Me.grpFieldProperties.Controls.Add(Me.btnDataFont)
        Me.grpFieldProperties.Location = New System.Drawing.Point(8, 8)
        Me.grpFieldProperties.Name = "grpFieldProperties"
        Me.grpFieldProperties.Size = New System.Drawing.Size(296, 152)
        Me.grpFieldProperties.TabIndex = 0
        Me.grpFieldProperties.TabStop = False
        Me.grpFieldProperties.Text = "Field Properties"
        '
        'cbkDisplayPrompt
        '
        Me.cbkDisplayPrompt.AutoSize = True
        Me.cbkDisplayPrompt.Checked = True
        Me.cbkDisplayPrompt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbkDisplayPrompt.Location = New System.Drawing.Point(96, 48)
        Me.cbkDisplayPrompt.Name = "cbkDisplayPrompt"
        Me.cbkDisplayPrompt.Size = New System.Drawing.Size(136, 17)
        Me.cbkDisplayPrompt.TabIndex = 2
        Me.cbkDisplayPrompt.Text = "Show Name on Display"
        Me.cbkDisplayPrompt.UseVisualStyleBackColor = True
        '
        'txtPrompt
        '
        Me.txtPrompt.Location = New System.Drawing.Point(96, 24)
        Me.txtPrompt.Name = "txtPrompt"
        Me.txtPrompt.Size = New System.Drawing.Size(176, 20)
        Me.txtPrompt.TabIndex = 1
        '
        'lblSampleFontForPrompt
        '
        Me.lblSampleFontForPrompt.AutoSize = True
        Me.lblSampleFontForPrompt.Location = New System.Drawing.Point(128, 83)
        Me.lblSampleFontForPrompt.Name = "lblSampleFontForPrompt"
        Me.lblSampleFontForPrompt.Size = New System.Drawing.Size(42, 13)
        Me.lblSampleFontForPrompt.TabIndex = 5
        Me.lblSampleFontForPrompt.Text = "Sample"
        '
        'lblSampleFontForData
        '
        Me.lblSampleFontForData.AutoSize = True
        Me.lblSampleFontForData.Location = New System.Drawing.Point(128, 115)
        Me.lblSampleFontForData.Name = "lblSampleFontForData"
        Me.lblSampleFontForData.Size = New System.Drawing.Size(42, 13)
        Me.lblSampleFontForData.TabIndex = 8
        Me.lblSampleFontForData.Text = "Sample"
        '
        'lblFontForPrompt
        '
        Me.lblFontForPrompt.AutoSize = True
        Me.lblFontForPrompt.Location = New System.Drawing.Point(8, 83)
        Me.lblFontForPrompt.Name = "lblFontForPrompt"
        Me.lblFontForPrompt.Size = New System.Drawing.Size(74, 13)
        Me.lblFontForPrompt.TabIndex = 3
        Me.lblFontForPrompt.Text = "Font for Name"
        '
        'lblFontForData
        '
        Me.lblFontForData.AutoSize = True
        Me.lblFontForData.Location = New System.Drawing.Point(8, 115)
        Me.lblFontForData.Name = "lblFontForData"
        Me.lblFontForData.Size = New System.Drawing.Size(69, 13)
        Me.lblFontForData.TabIndex = 6
        Me.lblFontForData.Text = "Font for Data"
        '
        'lblFieldName
        '
        Me.lblFieldName.AutoSize = True
        Me.lblFieldName.Location = New System.Drawing.Point(8, 28)
        Me.lblFieldName.Name = "lblFieldName"
        Me.lblFieldName.Size = New System.Drawing.Size(35, 13)
        Me.lblFieldName.TabIndex = 0
        Me.lblFieldName.Text = "Name"
        '
        'btnPromptFont
        '
        Me.btnPromptFont.Location = New System.Drawing.Point(96, 75)
        Me.btnPromptFont.Name = "btnPromptFont"
        Me.btnPromptFont.Size = New System.Drawing.Size(25, 25)
        Me.btnPromptFont.TabIndex = 4
        Me.btnPromptFont.Text = "..."
        Me.btnPromptFont.UseVisualStyleBackColor = True
        '
        'btnDataFont
        '
        Me.btnDataFont.Location = New System.Drawing.Point(96, 107)
        Me.btnDataFont.Name = "btnDataFont"
        Me.btnDataFont.Size = New System.Drawing.Size(25, 25)
        Me.btnDataFont.TabIndex = 7
        Me.btnDataFont.Text = "..."
        Me.btnDataFont.UseVisualStyleBackColor = True
        '
        'grpMathFieldField
        '
        Me.grpMathFieldField.Controls.Add(Me.lblSecondNumericField)
        Me.grpMathFieldField.Controls.Add(Me.lblOperator1)
        Me.grpMathFieldField.Controls.Add(Me.lblFirstNumericField)
        Me.grpMathFieldField.Controls.Add(Me.calcMathFieldField_Field2)
        Me.grpMathFieldField.Controls.Add(Me.calcMathFieldField_Operator)
        Me.grpMathFieldField.Controls.Add(Me.calcMathFieldField_Field1)
        Me.grpMathFieldField.Location = New System.Drawing.Point(320, 8)
        Me.grpMathFieldField.Name = "grpMathFieldField"
        Me.grpMathFieldField.Size = New System.Drawing.Size(296, 128)
        Me.grpMathFieldField.TabIndex = 3
        Me.grpMathFieldField.TabStop = False
        Me.grpMathFieldField.Text = "Math Calculation Using Two Numeric Fields"
        '
        'lblSecondNumericField
        '
        Me.lblSecondNumericField.AutoSize = True
        Me.lblSecondNumericField.Location = New System.Drawing.Point(173, 31)
        Me.lblSecondNumericField.Name = "lblSecondNumericField"
        Me.lblSecondNumericField.Size = New System.Drawing.Size(111, 13)
        Me.lblSecondNumericField.TabIndex = 2
        Me.lblSecondNumericField.Text = "Second Numeric Field"
        '
        'lblOperator1
        '
        Me.lblOperator1.AutoSize = True
        Me.lblOperator1.Location = New System.Drawing.Point(121, 32)
        Me.lblOperator1.Name = "lblOperator1"
        Me.lblOperator1.Size = New System.Drawing.Size(48, 13)
        Me.lblOperator1.TabIndex = 1
        Me.lblOperator1.Text = "Operator"
        '
        'lblFirstNumericField
        '
        Me.lblFirstNumericField.AutoSize = True
        Me.lblFirstNumericField.Location = New System.Drawing.Point(5, 32)
        Me.lblFirstNumericField.Name = "lblFirstNumericField"
        Me.lblFirstNumericField.Size = New System.Drawing.Size(93, 13)
        Me.lblFirstNumericField.TabIndex = 0
        Me.lblFirstNumericField.Text = "First Numeric Field"
        '
        'calcMathFieldField_Field2
        '
        Me.calcMathFieldField_Field2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.calcMathFieldField_Field2.FormattingEnabled = True
        Me.calcMathFieldField_Field2.Location = New System.Drawing.Point(176, 48)
        Me.calcMathFieldField_Field2.Name = "calcMathFieldField_Field2"
        Me.calcMathFieldField_Field2.Size = New System.Drawing.Size(112, 21)
        Me.calcMathFieldField_Field2.Sorted = True
        Me.calcMathFieldField_Field2.TabIndex = 5
        '
        'calcMathFieldField_Operator
        '
        Me.calcMathFieldField_Operator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.calcMathFieldField_Operator.DropDownWidth = 80
        Me.calcMathFieldField_Operator.FormattingEnabled = True
        Me.calcMathFieldField_Operator.Items.AddRange(New Object() {"+      (Add)", "-       (Subtract)", "*       (Multiply)", "/      (Divide)"})
        Me.calcMathFieldField_Operator.Location = New System.Drawing.Point(124, 48)
        Me.calcMathFieldField_Operator.Name = "calcMathFieldField_Operator"
        Me.calcMathFieldField_Operator.Size = New System.Drawing.Size(48, 21)
        Me.calcMathFieldField_Operator.TabIndex = 4
        '
        'calcMathFieldField_Field1
        '
        Me.calcMathFieldField_Field1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.calcMathFieldField_Field1.FormattingEnabled = True
        Me.calcMathFieldField_Field1.Location = New System.Drawing.Point(8, 48)
        Me.calcMathFieldField_Field1.Name = "calcMathFieldField_Field1"
        Me.calcMathFieldField_Field1.Size = New System.Drawing.Size(112, 21)
        Me.calcMathFieldField_Field1.Sorted = True
        Me.calcMathFieldField_Field1.TabIndex = 3
        '
        'grpMathFieldValue
        '
        Me.grpMathFieldValue.Controls.Add(Me.calcMathFieldValue_Value_New)
        Me.grpMathFieldValue.Controls.Add(Me.rbtnMathFieldValue_ValueFirst)
        Me.grpMathFieldValue.Controls.Add(Me.rbtnMathFieldValue_FieldFirst)
        Me.grpMathFieldValue.Controls.Add(Me.lblMathFieldValue_Value)
        Me.grpMathFieldValue.Controls.Add(Me.lblOperator)
        Me.grpMathFieldValue.Controls.Add(Me.lblMathFieldValueField)
        Me.grpMathFieldValue.Controls.Add(Me.calcMathFieldValue_Operator)
        Me.grpMathFieldValue.Controls.Add(Me.calcMathFieldValue_Field)
        Me.grpMathFieldValue.Location = New System.Drawing.Point(320, 144)
        Me.grpMathFieldValue.Name = "grpMathFieldValue"
        Me.grpMathFieldValue.Size = New System.Drawing.Size(296, 128)
        Me.grpMathFieldValue.TabIndex = 4
        Me.grpMathFieldValue.TabStop = False
        Me.grpMathFieldValue.Text = "Math Calculation Using a Field and Another Number"
        '
        'calcMathFieldValue_Value_New
        '
        Me.calcMathFieldValue_Value_New.Location = New System.Drawing.Point(178, 49)
        Me.calcMathFieldValue_Value_New.Name = "calcMathFieldValue_Value_New"
        Me.calcMathFieldValue_Value_New.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.calcMathFieldValue_Value_New.Size = New System.Drawing.Size(110, 20)
        Me.calcMathFieldValue_Value_New.TabIndex = 5
        '
        'rbtnMathFieldValue_ValueFirst
        '
        Me.rbtnMathFieldValue_ValueFirst.AutoSize = True
        Me.rbtnMathFieldValue_ValueFirst.Location = New System.Drawing.Point(82, 100)
        Me.rbtnMathFieldValue_ValueFirst.Name = "rbtnMathFieldValue_ValueFirst"
        Me.rbtnMathFieldValue_ValueFirst.Size = New System.Drawing.Size(84, 17)
        Me.rbtnMathFieldValue_ValueFirst.TabIndex = 7
        Me.rbtnMathFieldValue_ValueFirst.Text = "Number First"
        Me.rbtnMathFieldValue_ValueFirst.UseVisualStyleBackColor = True
        '
        'rbtnMathFieldValue_FieldFirst
        '
        Me.rbtnMathFieldValue_FieldFirst.AutoSize = True
        Me.rbtnMathFieldValue_FieldFirst.Checked = True
        Me.rbtnMathFieldValue_FieldFirst.Location = New System.Drawing.Point(82, 76)
        Me.rbtnMathFieldValue_FieldFirst.Name = "rbtnMathFieldValue_FieldFirst"
        Me.rbtnMathFieldValue_FieldFirst.Size = New System.Drawing.Size(111, 17)
        Me.rbtnMathFieldValue_FieldFirst.TabIndex = 6
        Me.rbtnMathFieldValue_FieldFirst.TabStop = True
        Me.rbtnMathFieldValue_FieldFirst.Text = "Numeric Field First"
        Me.rbtnMathFieldValue_FieldFirst.UseVisualStyleBackColor = True
        '
        'lblMathFieldValue_Value
        '
        Me.lblMathFieldValue_Value.AutoSize = True
        Me.lblMathFieldValue_Value.Location = New System.Drawing.Point(173, 32)
        Me.lblMathFieldValue_Value.Name = "lblMathFieldValue_Value"
        Me.lblMathFieldValue_Value.Size = New System.Drawing.Size(44, 13)
        Me.lblMathFieldValue_Value.TabIndex = 2
        Me.lblMathFieldValue_Value.Text = "Number"
        '
        'lblOperator
        '
        Me.lblOperator.AutoSize = True
        Me.lblOperator.Location = New System.Drawing.Point(121, 32)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(48, 13)
        Me.lblOperator.TabIndex = 1
        Me.lblOperator.Text = "Operator"
        '
        'lblMathFieldValueField
        '
        Me.lblMathFieldValueField.AutoSize = True
        Me.lblMathFieldValueField.Location = New System.Drawing.Point(5, 32)
        Me.lblMathFieldValueField.Name = "lblMathFieldValueField"
        Me.lblMathFieldValueField.Size = New System.Drawing.Size(71, 13)
        Me.lblMathFieldValueField.TabIndex = 0
        Me.lblMathFieldValueField.Text = "Numeric Field"
        '
        'calcMathFieldValue_Operator
        '
        Me.calcMathFieldValue_Operator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.calcMathFieldValue_Operator.DropDownWidth = 80
        Me.calcMathFieldValue_Operator.FormattingEnabled = True
        Me.calcMathFieldValue_Operator.Items.AddRange(New Object() {"+      (Add)", "-       (Subtract)", "*       (Multiply)", "/      (Divide)"})
        Me.calcMathFieldValue_Operator.Location = New System.Drawing.Point(124, 48)
        Me.calcMathFieldValue_Operator.Name = "calcMathFieldValue_Operator"
        Me.calcMathFieldValue_Operator.Size = New System.Drawing.Size(48, 21)
        Me.calcMathFieldValue_Operator.TabIndex = 4
        '
        'calcMathFieldValue_Field
        '
        Me.calcMathFieldValue_Field.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.calcMathFieldValue_Field.FormattingEnabled = True
        Me.calcMathFieldValue_Field.Location = New System.Drawing.Point(8, 48)
        Me.calcMathFieldValue_Field.Name = "calcMathFieldValue_Field"
        Me.calcMathFieldValue_Field.Size = New System.Drawing.Size(112, 21)
        Me.calcMathFieldValue_Field.Sorted = True
        Me.calcMathFieldValue_Field.TabIndex = 3
        '
        'grpConcatFieldField
        '
        Me.grpConcatFieldField.Controls.Add(Me.calcCombineFieldField_Seperator)
        Me.grpConcatFieldField.Controls.Add(Me.lbl_CFF_Field2)
        Me.grpConcatFieldField.Controls.Add(Me.lbl_CFF_Seperator)
        Me.grpConcatFieldField.Controls.Add(Me.lbl_CFF_Field1)
        Me.grpConcatFieldField.Controls.Add(Me.calcCombineFieldField_Field2)
        Me.grpConcatFieldField.Controls.Add(Me.calcCombineFieldField_Field1)
        Me.grpConcatFieldField.Location = New System.Drawing.Point(320, 280)
        Me.grpConcatFieldField.Name = "grpConcatFieldField"
        Me.grpConcatFieldField.Size = New System.Drawing.Size(296, 128)
        Me.grpConcatFieldField.TabIndex = 5
        Me.grpConcatFieldField.TabStop = False
        Me.grpConcatFieldField.Text = "Combine Two Fields"
        '
        'calcCombineFieldField_Seperator
        '
        Me.calcCombineFieldField_Seperator.Location = New System.Drawing.Point(123, 48)
        Me.calcCombineFieldField_Seperator.Name = "calcCombineFieldField_Seperator"
        Me.calcCombineFieldField_Seperator.Size = New System.Drawing.Size(49, 20)
        Me.calcCombineFieldField_Seperator.TabIndex = 4
        Me.calcCombineFieldField_Seperator.Text = " "
        '
        'lbl_CFF_Field2
        '
        Me.lbl_CFF_Field2.AutoSize = True
        Me.lbl_CFF_Field2.Location = New System.Drawing.Point(173, 32)
        Me.lbl_CFF_Field2.Name = "lbl_CFF_Field2"
        Me.lbl_CFF_Field2.Size = New System.Drawing.Size(69, 13)
        Me.lbl_CFF_Field2.TabIndex = 2
        Me.lbl_CFF_Field2.Text = "Second Field"
        '
        'lbl_CFF_Seperator
        '
        Me.lbl_CFF_Seperator.AutoSize = True
        Me.lbl_CFF_Seperator.Location = New System.Drawing.Point(121, 32)
        Me.lbl_CFF_Seperator.Name = "lbl_CFF_Seperator"
        Me.lbl_CFF_Seperator.Size = New System.Drawing.Size(53, 13)
        Me.lbl_CFF_Seperator.TabIndex = 1
        Me.lbl_CFF_Seperator.Text = "Seperator"
        '
        'lbl_CFF_Field1
        '
        Me.lbl_CFF_Field1.AutoSize = True
        Me.lbl_CFF_Field1.Location = New System.Drawing.Point(5, 31)
        Me.lbl_CFF_Field1.Name = "lbl_CFF_Field1"
        Me.lbl_CFF_Field1.Size = New System.Drawing.Size(51, 13)
        Me.lbl_CFF_Field1.TabIndex = 0
        Me.lbl_CFF_Field1.Text = "First Field"
        '
        'calcCombineFieldField_Field2
        '
        Me.calcCombineFieldField_Field2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.calcCombineFieldField_Field2.FormattingEnabled = True
        Me.calcCombineFieldField_Field2.Location = New System.Drawing.Point(176, 48)
        Me.calcCombineFieldField_Field2.Name = "calcCombineFieldField_Field2"
        Me.calcCombineFieldField_Field2.Size = New System.Drawing.Size(112, 21)
        Me.calcCombineFieldField_Field2.Sorted = True
        Me.calcCombineFieldField_Field2.TabIndex = 5
        '
        'calcCombineFieldField_Field1
        '
        Me.calcCombineFieldField_Field1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.calcCombineFieldField_Field1.FormattingEnabled = True
        Me.calcCombineFieldField_Field1.Location = New System.Drawing.Point(8, 48)
        Me.calcCombineFieldField_Field1.Name = "calcCombineFieldField_Field1"
        Me.calcCombineFieldField_Field1.Size = New System.Drawing.Size(112, 21)
        Me.calcCombineFieldField_Field1.Sorted = True
        Me.calcCombineFieldField_Field1.TabIndex = 3
        '
        'grpConcatFieldValue
        '
        Me.grpConcatFieldValue.Controls.Add(Me.calcCombineFieldValue_Value)
        Me.grpConcatFieldValue.Controls.Add(Me.lblCombineFieldValue_Value)
        Me.grpConcatFieldValue.Controls.Add(Me.lblCombineFieldValue_Field1)
        Me.grpConcatFieldValue.Controls.Add(Me.rbtnCombineFieldValue_TextFirst)
        Me.grpConcatFieldValue.Controls.Add(Me.rbtnCombineFieldValue_FieldFirst)
        Me.grpConcatFieldValue.Controls.Add(Me.calcCombineFieldValue_Field)
        Me.grpConcatFieldValue.Location = New System.Drawing.Point(320, 416)
        Me.grpConcatFieldValue.Name = "grpConcatFieldValue"
        Me.grpConcatFieldValue.Size = New System.Drawing.Size(296, 128)
        Me.grpConcatFieldValue.TabIndex = 6
        Me.grpConcatFieldValue.TabStop = False
        Me.grpConcatFieldValue.Text = "Combine Field and Another Value"
        '
        'calcCombineFieldValue_Value
        '
        Me.calcCombineFieldValue_Value.Location = New System.Drawing.Point(150, 40)
        Me.calcCombineFieldValue_Value.Name = "calcCombineFieldValue_Value"
        Me.calcCombineFieldValue_Value.Size = New System.Drawing.Size(134, 20)
        Me.calcCombineFieldValue_Value.TabIndex = 3
        '
        'lblCombineFieldValue_Value
        '
        Me.lblCombineFieldValue_Value.AutoSize = True
        Me.lblCombineFieldValue_Value.Location = New System.Drawing.Point(150, 24)
        Me.lblCombineFieldValue_Value.Name = "lblCombineFieldValue_Value"
        Me.lblCombineFieldValue_Value.Size = New System.Drawing.Size(28, 13)
        Me.lblCombineFieldValue_Value.TabIndex = 1
        Me.lblCombineFieldValue_Value.Text = "Text"
        '
        'lblCombineFieldValue_Field1
        '
        Me.lblCombineFieldValue_Field1.AutoSize = True
        Me.lblCombineFieldValue_Field1.Location = New System.Drawing.Point(8, 24)
        Me.lblCombineFieldValue_Field1.Name = "lblCombineFieldValue_Field1"
        Me.lblCombineFieldValue_Field1.Size = New System.Drawing.Size(29, 13)
        Me.lblCombineFieldValue_Field1.TabIndex = 0
        Me.lblCombineFieldValue_Field1.Text = "Field"
        '
        'rbtnCombineFieldValue_TextFirst
        '
        Me.rbtnCombineFieldValue_TextFirst.AutoSize = True
        Me.rbtnCombineFieldValue_TextFirst.Location = New System.Drawing.Point(82, 96)
        Me.rbtnCombineFieldValue_TextFirst.Name = "rbtnCombineFieldValue_TextFirst"
        Me.rbtnCombineFieldValue_TextFirst.Size = New System.Drawing.Size(98, 17)
        Me.rbtnCombineFieldValue_TextFirst.TabIndex = 5
        Me.rbtnCombineFieldValue_TextFirst.Text = "Text Value First"
        Me.rbtnCombineFieldValue_TextFirst.UseVisualStyleBackColor = True
        '
        'rbtnCombineFieldValue_FieldFirst
        '
        Me.rbtnCombineFieldValue_FieldFirst.AutoSize = True
        Me.rbtnCombineFieldValue_FieldFirst.Checked = True
        Me.rbtnCombineFieldValue_FieldFirst.Location = New System.Drawing.Point(82, 73)
        Me.rbtnCombineFieldValue_FieldFirst.Name = "rbtnCombineFieldValue_FieldFirst"
        Me.rbtnCombineFieldValue_FieldFirst.Size = New System.Drawing.Size(99, 17)
        Me.rbtnCombineFieldValue_FieldFirst.TabIndex = 4
        Me.rbtnCombineFieldValue_FieldFirst.TabStop = True
        Me.rbtnCombineFieldValue_FieldFirst.Text = "Field Value First"
        Me.rbtnCombineFieldValue_FieldFirst.UseVisualStyleBackColor = True
        '
        'calcCombineFieldValue_Field
        '
        Me.calcCombineFieldValue_Field.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.calcCombineFieldValue_Field.FormattingEnabled = True
        Me.calcCombineFieldValue_Field.Location = New System.Drawing.Point(8, 40)
        Me.calcCombineFieldValue_Field.Name = "calcCombineFieldValue_Field"
        Me.calcCombineFieldValue_Field.Size = New System.Drawing.Size(134, 21)
        Me.calcCombineFieldValue_Field.Sorted = True
        Me.calcCombineFieldValue_Field.TabIndex = 2
        '
        'cmbCalculationType
        '
        Me.cmbCalculationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCalculationType.FormattingEnabled = True
        Me.cmbCalculationType.Items.AddRange(New Object() {"Math Calculation Using Two Numeric Fields", "Math Calculation Using a Field and Another Number", "Combine Two Fields", "Combine a Field and Another Value", "Sum Numeric Fields", "Date Calculation - Date Before or After"})
        Me.cmbCalculationType.Location = New System.Drawing.Point(8, 168)
        Me.cmbCalculationType.Name = "cmbCalculationType"
        Me.cmbCalculationType.Size = New System.Drawing.Size(296, 21)
        Me.cmbCalculationType.TabIndex = 1
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(32, 200)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(256, 128)
        Me.lblInstructions.TabIndex = 2
        Me.lblInstructions.Text = "Select the type of calculation you would like from the drop down list."
        '
        'llblViewExamples
        '
        Me.llblViewExamples.AutoSize = True
        Me.llblViewExamples.Location = New System.Drawing.Point(8, 344)
        Me.llblViewExamples.Name = "llblViewExamples"
        Me.llblViewExamples.Size = New System.Drawing.Size(52, 13)
        Me.llblViewExamples.TabIndex = 8
        Me.llblViewExamples.TabStop = True
        Me.llblViewExamples.Text = "Examples"
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(136, 336)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(216, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grpSumNumericFields
        '
        Me.grpSumNumericFields.Controls.Add(Me.lblSelectFieldsToSum)
        Me.grpSumNumericFields.Controls.Add(Me.chkLBSumFields)
        Me.grpSumNumericFields.Location = New System.Drawing.Point(12, 418)
        Me.grpSumNumericFields.Name = "grpSumNumericFields"
        Me.grpSumNumericFields.Size = New System.Drawing.Size(296, 128)
        Me.grpSumNumericFields.TabIndex = 7
        Me.grpSumNumericFields.TabStop = False
        Me.grpSumNumericFields.Text = "Sum Numeric Fields"
        Me.grpSumNumericFields.Visible = False
        '
        'lblSelectFieldsToSum
        '
        Me.lblSelectFieldsToSum.AutoSize = True
        Me.lblSelectFieldsToSum.Location = New System.Drawing.Point(8, 22)
        Me.lblSelectFieldsToSum.Name = "lblSelectFieldsToSum"
        Me.lblSelectFieldsToSum.Size = New System.Drawing.Size(103, 13)
        Me.lblSelectFieldsToSum.TabIndex = 0
        Me.lblSelectFieldsToSum.Text = "Select Fields to Sum"
        '
        'chkLBSumFields
        '
        Me.chkLBSumFields.CheckOnClick = True
        Me.chkLBSumFields.FormattingEnabled = True
        Me.chkLBSumFields.Location = New System.Drawing.Point(8, 40)
        Me.chkLBSumFields.Name = "chkLBSumFields"
        Me.chkLBSumFields.Size = New System.Drawing.Size(280, 79)
        Me.chkLBSumFields.Sorted = True
        Me.chkLBSumFields.TabIndex = 1
        '
        'ContextHelp
        '
        Me.ContextHelp.HelpNamespace = "Documentation\Database_Oasis_Help.chm"
        '
        'grpDateBeforeAfter
        '
        Me.grpDateBeforeAfter.Controls.Add(Me.DateCalcInstructionsLabel)
        Me.grpDateBeforeAfter.Controls.Add(Me.DateCalcDateFieldLabel)
        Me.grpDateBeforeAfter.Controls.Add(Me.DateCalcBeforeAfterLabel)
        Me.grpDateBeforeAfter.Controls.Add(Me.DateCalcNumDaysLabel)
        Me.grpDateBeforeAfter.Controls.Add(Me.DateCalcDateField)
        Me.grpDateBeforeAfter.Controls.Add(Me.DateCalcBeforeAfter)
        Me.grpDateBeforeAfter.Controls.Add(Me.DateCalcDaysSpin)
        Me.grpDateBeforeAfter.Location = New System.Drawing.Point(622, 8)
        Me.grpDateBeforeAfter.Name = "grpDateBeforeAfter"
        Me.grpDateBeforeAfter.Size = New System.Drawing.Size(296, 128)
        Me.grpDateBeforeAfter.TabIndex = 6
        Me.grpDateBeforeAfter.TabStop = False
        Me.grpDateBeforeAfter.Text = "Date Calculation - Date Before or After"
        '
        'DateCalcInstructionsLabel
        '
        Me.DateCalcInstructionsLabel.AutoSize = True
        Me.DateCalcInstructionsLabel.Location = New System.Drawing.Point(26, 21)
        Me.DateCalcInstructionsLabel.Name = "DateCalcInstructionsLabel"
        Me.DateCalcInstructionsLabel.Size = New System.Drawing.Size(106, 13)
        Me.DateCalcInstructionsLabel.TabIndex = 6
        Me.DateCalcInstructionsLabel.Text = "Return a date that is:"
        '
        'DateCalcDateFieldLabel
        '
        Me.DateCalcDateFieldLabel.AutoSize = True
        Me.DateCalcDateFieldLabel.Location = New System.Drawing.Point(39, 96)
        Me.DateCalcDateFieldLabel.Name = "DateCalcDateFieldLabel"
        Me.DateCalcDateFieldLabel.Size = New System.Drawing.Size(55, 13)
        Me.DateCalcDateFieldLabel.TabIndex = 5
        Me.DateCalcDateFieldLabel.Text = "Date Field"
        '
        'DateCalcBeforeAfterLabel
        '
        Me.DateCalcBeforeAfterLabel.AutoSize = True
        Me.DateCalcBeforeAfterLabel.Location = New System.Drawing.Point(39, 70)
        Me.DateCalcBeforeAfterLabel.Name = "DateCalcBeforeAfterLabel"
        Me.DateCalcBeforeAfterLabel.Size = New System.Drawing.Size(71, 13)
        Me.DateCalcBeforeAfterLabel.TabIndex = 4
        Me.DateCalcBeforeAfterLabel.Text = "Before / After"
        '
        'DateCalcNumDaysLabel
        '
        Me.DateCalcNumDaysLabel.AutoSize = True
        Me.DateCalcNumDaysLabel.Location = New System.Drawing.Point(39, 45)
        Me.DateCalcNumDaysLabel.Name = "DateCalcNumDaysLabel"
        Me.DateCalcNumDaysLabel.Size = New System.Drawing.Size(83, 13)
        Me.DateCalcNumDaysLabel.TabIndex = 3
        Me.DateCalcNumDaysLabel.Text = "Number of Days"
        '
        'DateCalcDateField
        '
        Me.DateCalcDateField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateCalcDateField.FormattingEnabled = True
        Me.DateCalcDateField.Location = New System.Drawing.Point(128, 93)
        Me.DateCalcDateField.Name = "DateCalcDateField"
        Me.DateCalcDateField.Size = New System.Drawing.Size(122, 21)
        Me.DateCalcDateField.TabIndex = 2
        '
        'DateCalcBeforeAfter
        '
        Me.DateCalcBeforeAfter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateCalcBeforeAfter.FormattingEnabled = True
        Me.DateCalcBeforeAfter.Items.AddRange(New Object() {"Days Before", "Days After"})
        Me.DateCalcBeforeAfter.Location = New System.Drawing.Point(128, 67)
        Me.DateCalcBeforeAfter.Name = "DateCalcBeforeAfter"
        Me.DateCalcBeforeAfter.Size = New System.Drawing.Size(122, 21)
        Me.DateCalcBeforeAfter.TabIndex = 1
        '
        'DateCalcDaysSpin
        '
        Me.DateCalcDaysSpin.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.DateCalcDaysSpin.Location = New System.Drawing.Point(128, 42)
        Me.DateCalcDaysSpin.Name = "DateCalcDaysSpin"
        Me.DateCalcDaysSpin.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.DateCalcDaysSpin.Properties.IsFloatValue = False
        Me.DateCalcDaysSpin.Properties.Mask.EditMask = "####"
        Me.DateCalcDaysSpin.Properties.MaxLength = 4
        Me.DateCalcDaysSpin.Properties.MaxValue = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.DateCalcDaysSpin.Properties.NullText = "0"
        Me.DateCalcDaysSpin.Size = New System.Drawing.Size(52, 20)
        Me.DateCalcDaysSpin.TabIndex = 0
        '
        'CustomCalculatedFieldProperties
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(926, 558)
        Me.Controls.Add(Me.grpDateBeforeAfter)
        Me.Controls.Add(Me.grpSumNumericFields)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.llblViewExamples)
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.cmbCalculationType)
        Me.Controls.Add(Me.grpFieldProperties)
        Me.Controls.Add(Me.grpMathFieldField)
        Me.Controls.Add(Me.grpMathFieldValue)
        Me.Controls.Add(Me.grpConcatFieldField)
        Me.Controls.Add(Me.grpConcatFieldValue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.ContextHelp.SetHelpKeyword(Me, "ContextSensitive\Calculated_Field_Properties.htm")
        Me.ContextHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "CustomCalculatedFieldProperties"
        Me.ContextHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Calculated Field"
        Me.grpFieldProperties.ResumeLayout(False)
        Me.grpFieldProperties.PerformLayout()
        Me.grpMathFieldField.ResumeLayout(False)
        Me.grpMathFieldField.PerformLayout()
        Me.grpMathFieldValue.ResumeLayout(False)
        Me.grpMathFieldValue.PerformLayout()
        CType(Me.calcMathFieldValue_Value_New.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpConcatFieldField.ResumeLayout(False)
        Me.grpConcatFieldField.PerformLayout()
        Me.grpConcatFieldValue.ResumeLayout(False)
        Me.grpConcatFieldValue.PerformLayout()
        Me.grpSumNumericFields.ResumeLayout(False)
        Me.grpSumNumericFields.PerformLayout()
        Me.grpDateBeforeAfter.ResumeLayout(False)
        Me.grpDateBeforeAfter.PerformLayout()
        CType(Me.DateCalcDaysSpin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpFieldProperties As System.Windows.Forms.GroupBox
    Friend WithEvents grpMathFieldField As System.Windows.Forms.GroupBox
    Friend WithEvents grpMathFieldValue As System.Windows.Forms.GroupBox
    Friend WithEvents grpConcatFieldField As System.Windows.Forms.GroupBox
    Friend WithEvents grpConcatFieldValue As System.Windows.Forms.GroupBox
    Friend WithEvents cbkDisplayPrompt As System.Windows.Forms.CheckBox
    Friend WithEvents txtPrompt As System.Windows.Forms.TextBox
    Friend WithEvents lblSampleFontForPrompt As System.Windows.Forms.Label
    Friend WithEvents lblSampleFontForData As System.Windows.Forms.Label
    Friend WithEvents lblFontForPrompt As System.Windows.Forms.Label
    Friend WithEvents lblFontForData As System.Windows.Forms.Label
    Friend WithEvents lblFieldName As System.Windows.Forms.Label
    Friend WithEvents btnPromptFont As System.Windows.Forms.Button
    Friend WithEvents btnDataFont As System.Windows.Forms.Button
    Friend WithEvents cmbCalculationType As System.Windows.Forms.ComboBox
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents llblViewExamples As System.Windows.Forms.LinkLabel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSecondNumericField As System.Windows.Forms.Label
    Friend WithEvents lblOperator1 As System.Windows.Forms.Label
    Friend WithEvents lblFirstNumericField As System.Windows.Forms.Label
    Friend WithEvents calcMathFieldField_Field2 As System.Windows.Forms.ComboBox
    Friend WithEvents calcMathFieldField_Operator As System.Windows.Forms.ComboBox
    Friend WithEvents calcMathFieldField_Field1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblMathFieldValue_Value As System.Windows.Forms.Label
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents lblMathFieldValueField As System.Windows.Forms.Label
    Friend WithEvents calcMathFieldValue_Operator As System.Windows.Forms.ComboBox
    Friend WithEvents calcMathFieldValue_Field As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_CFF_Field2 As System.Windows.Forms.Label
    Friend WithEvents lbl_CFF_Seperator As System.Windows.Forms.Label
    Friend WithEvents lbl_CFF_Field1 As System.Windows.Forms.Label
    Friend WithEvents calcCombineFieldField_Field2 As System.Windows.Forms.ComboBox
    Friend WithEvents calcCombineFieldField_Field1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCombineFieldValue_Value As System.Windows.Forms.Label
    Friend WithEvents lblCombineFieldValue_Field1 As System.Windows.Forms.Label
    Friend WithEvents rbtnCombineFieldValue_TextFirst As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnCombineFieldValue_FieldFirst As System.Windows.Forms.RadioButton
    Friend WithEvents calcCombineFieldValue_Field As System.Windows.Forms.ComboBox
    Friend WithEvents calcCombineFieldField_Seperator As System.Windows.Forms.TextBox
    Friend WithEvents calcCombineFieldValue_Value As System.Windows.Forms.TextBox
    Friend WithEvents grpSumNumericFields As System.Windows.Forms.GroupBox
    Friend WithEvents chkLBSumFields As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblSelectFieldsToSum As System.Windows.Forms.Label
    Friend WithEvents rbtnMathFieldValue_ValueFirst As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnMathFieldValue_FieldFirst As System.Windows.Forms.RadioButton
    Friend WithEvents ContextHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents calcMathFieldValue_Value_New As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpDateBeforeAfter As System.Windows.Forms.GroupBox
    Friend WithEvents DateCalcDaysSpin As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents DateCalcDateField As System.Windows.Forms.ComboBox
    Friend WithEvents DateCalcBeforeAfter As System.Windows.Forms.ComboBox
    Friend WithEvents DateCalcDateFieldLabel As System.Windows.Forms.Label
    Friend WithEvents DateCalcBeforeAfterLabel As System.Windows.Forms.Label
    Friend WithEvents DateCalcNumDaysLabel As System.Windows.Forms.Label
    Friend WithEvents DateCalcInstructionsLabel As System.Windows.Forms.Label
End Class
End Namespace
