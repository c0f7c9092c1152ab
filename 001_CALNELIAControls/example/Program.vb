Imports CALNELIA.Controls
Imports CALNELIA.Lib
Imports CALNELIA.Lib.Display

''' <summary>
''' Hosts the controls the way a form designer does: a display form holding one of each control,
''' loaded from its display object, and a toolbox that adds new elements and colours the display.
''' Double-click an element to edit its properties; drag it to move it.
''' </summary>
Module Program
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New DisplayForm)
    End Sub
End Module

Public Class DisplayForm
    Inherits Form

    Private ReadOnly mToolbox As New Form With {.Text = "Toolbox", .ShowInTaskbar = False,
        .FormBorderStyle = FormBorderStyle.SizableToolWindow, .StartPosition = FormStartPosition.Manual,
        .Location = New Point(10, 20), .ClientSize = New Size(220, 440)}
    Private WithEvents mTools As New ListView With {.Dock = DockStyle.Fill, .View = View.Details,
        .FullRowSelect = True, .MultiSelect = False, .HeaderStyle = ColumnHeaderStyle.None,
        .SmallImageList = New ImageList}
    Private ReadOnly mDescription As New TextBox With {.Dock = DockStyle.Bottom, .Height = 120,
        .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
    Private WithEvents mBackColor As New CustomColorListControl With {.Dock = DockStyle.Bottom}
    Private mShowButtonMessage As Boolean = True
    Private mNewElements As Integer

    Private mDragging As Control
    Private mDragOffset As Size
    Private mLastDown As Control
    Private mLastDownTime As Integer

    Public Sub New()
        Text = "Display"
        StartPosition = FormStartPosition.Manual
        Location = New Point(240, 20)
        ClientSize = New Size(640, 420)

        Dim heading As CustomLabelObject = CustomLabelObject.CreateObject()
        heading.Text = "Order"
        heading.Font = New Font(Font.FontFamily, 14, FontStyle.Bold)
        AddElement(New CustomLabelControl, Place(heading, 12, 8, 100, 25))

        AddElement(New CustomStringDisplayControl, Field(CustomTextFieldObject.CreateObject(), "Customer", "Customer", 60))
        AddElement(New CustomListFieldControl, Field(CustomListFieldObject.CreateObject(), "Category", "Category", 90))
        AddElement(New CustomDateFieldControl, Field(CustomDateFieldObject.CreateObject(), "Due", "Due", 120))
        AddElement(New CustomNumericFieldControl, Field(CustomNumericFieldObject.CreateObject(), "Unit Price", "Price", 150))
        AddElement(New CustomNumericFieldControl, Field(CustomNumericFieldObject.CreateObject(), "Quantity", "Qty", 180))
        Dim total As CustomCalculatedFieldObject = Field(CustomCalculatedFieldObject.CreateObject(), "Total", "[Price] * [Qty]", 210)
        AddElement(New CustomCalculatedFieldControl, total)
        Dim notes As CustomNoteFieldObject = Field(CustomNoteFieldObject.CreateObject(), "Notes", "Notes", 240)
        notes.HeightSize = 60
        AddElement(New CustomNoteFieldControl, notes)

        Dim paid As CustomCheckBoxObject = CustomCheckBoxObject.CreateObject()
        paid.Text = "Paid"
        AddElement(New CustomCheckBoxControl, Place(paid, 110, 310, 120, 24))
        Dim save As CustomButtonObject = CustomButtonObject.CreateObject()
        save.Text = "Save"
        AddElement(New CustomButtonControl, Place(save, 110, 345, 75, 25))

        Dim logo As CustomLogoObject = CustomLogoObject.CreateObject()
        logo.BackgroundImage = New Bitmap(200, 60)
        Using g As Graphics = Graphics.FromImage(logo.BackgroundImage)
            g.Clear(Color.LightSteelBlue)
        End Using
        AddElement(New CustomLogoControl, Place(logo, 420, 10, 200, 60))
        Dim photo As CustomPictureFieldObject = Field(CustomPictureFieldObject.CreateObject(), "Photo", "Photo", 100)
        photo.LabelLeft = 470
        photo.LabelTop = 82
        AddElement(New CustomPictureFieldControl, Place(photo, 470, 100, 120, 120))

        ' Added last, so it lies behind the fields it frames.
        Dim box As CustomGroupBoxObject = CustomGroupBoxObject.CreateObject()
        box.Text = "Details"
        AddElement(New CustomGroupBoxControl, Place(box, 5, 40, 330, 370))

        For Each tool As Control In New Control() {New CustomPointerControl, New CustomLabelControl,
                New CustomGroupBoxControl, New CustomLogoControl, New CustomButtonControl,
                New CustomCheckBoxControl, New CustomStringDisplayControl, New CustomNumericFieldControl,
                New CustomListFieldControl, New CustomDateFieldControl, New CustomNoteFieldControl,
                New CustomPictureFieldControl, New CustomCalculatedFieldControl}
            Dim entry As ICustomControl = CType(tool, ICustomControl)
            mTools.SmallImageList.Images.Add(entry.ToolboxImage)
            mTools.Items.Add(New ListViewItem(entry.ToolBoxName, mTools.Items.Count) With {.Tag = tool})
        Next
        mTools.Columns.Add("Tool", 190)
        mToolbox.Controls.Add(mTools)
        mToolbox.Controls.Add(mDescription)
        mToolbox.Controls.Add(New Label With {.Text = "Display colour", .Dock = DockStyle.Bottom, .Height = 18})
        mToolbox.Controls.Add(mBackColor)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        mToolbox.Show(Me)
    End Sub

    Private Shared Function Place(Of T As ControlBase)(ByVal CustomObject As T, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) As T
        CustomObject.LeftLocation = x
        CustomObject.TopLocation = y
        CustomObject.WidthSize = width
        CustomObject.HeightSize = height
        Return CustomObject
    End Function

    ''' <summary>
    ''' A field with its name in a prompt label on the left. DataSource is the field's column (or,
    ''' for a calculated field, its expression).
    ''' </summary>
    Private Shared Function Field(Of T As ControlBaseWithLabel)(ByVal CustomObject As T, ByVal name As String, ByVal dataSource As String, ByVal y As Integer) As T
        CustomObject.LabelText = name
        CustomObject.DataSource = dataSource
        CustomObject.LabelLeft = 15
        CustomObject.LabelTop = y + 3
        Return Place(CustomObject, 110, y, 200, 20)
    End Function

    ''' <summary>
    ''' Loads an element from its object, as a designer does when it opens a display. A field also
    ''' gets its prompt label, a label control that shows and edits the same object.
    ''' </summary>
    Private Sub AddElement(ByVal element As Control, ByVal CustomObject As ControlBase)
        CType(element, ICustomControl).InitializeWithObject(CustomObject)
        Controls.Add(element)
        Attach(element)
        If TypeOf CustomObject Is ControlBaseWithLabel AndAlso Not TypeOf element Is CustomLabelControl Then
            AddElement(New CustomLabelControl, CustomObject)
        End If
    End Sub

    Private Sub Attach(ByVal element As Control)
        AddHandler CType(element, ICustomControl).RefreshParent, AddressOf RefreshPromptLabels
        Hook(element, element)
    End Sub

    ''' <summary>The element takes the mouse for itself and for every control inside it.</summary>
    Private Sub Hook(ByVal part As Control, ByVal element As Control)
        AddHandler part.MouseDown, Sub(sender As Object, e As MouseEventArgs) Element_MouseDown(element, e)
        AddHandler part.MouseMove, AddressOf Element_MouseMove
        AddHandler part.MouseUp, Sub() mDragging = Nothing
        For Each child As Control In part.Controls
            Hook(child, element)
        Next
    End Sub

    Private Sub Element_MouseDown(ByVal element As Control, ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        If element Is mLastDown AndAlso Environment.TickCount - mLastDownTime <= SystemInformation.DoubleClickTime Then
            mLastDown = Nothing
            mDragging = Nothing
            CType(element, ICustomControl).ModifyProperties()
            Exit Sub
        End If
        mLastDown = element
        mLastDownTime = Environment.TickCount
        mDragging = element
        mDragOffset = New Size(PointToClient(Cursor.Position) - New Size(element.Location))
    End Sub

    ''' <summary>
    ''' The element follows the mouse; its ControlCommonHandler keeps it inside the form and writes
    ''' the new place into its object.
    ''' </summary>
    Private Sub Element_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If mDragging Is Nothing OrElse Control.MouseButtons <> MouseButtons.Left Then Exit Sub
        mDragging.Location = PointToClient(Cursor.Position) - mDragOffset
    End Sub

    ''' <summary>A field's dialog may have changed its name, so the prompt labels reload.</summary>
    Private Sub RefreshPromptLabels(ByVal sender As Object, ByVal e As EventArgs)
        For Each element As Control In Controls
            If TypeOf element Is CustomLabelControl AndAlso TypeOf element.Tag Is ControlBaseWithLabel Then
                element.Refresh()
            End If
        Next
    End Sub

    Private Sub mBackColor_ColorChanged() Handles mBackColor.ColorChanged
        BackColor = Color.FromName(mBackColor.ColorName)
    End Sub

    Private Sub mTools_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mTools.SelectedIndexChanged
        If mTools.SelectedItems.Count = 0 Then Exit Sub
        mDescription.Text = CType(mTools.SelectedItems(0).Tag, ICustomControl).ToolBoxDescription
    End Sub

    ''' <summary>
    ''' Double-clicking a tool places a new element; PopulateTagWithNewObject gives it its object and
    ''' opens its dialog. A new field gets a column of its own and its prompt label above it.
    ''' </summary>
    Private Sub mTools_ItemActivate(ByVal sender As Object, ByVal e As EventArgs) Handles mTools.ItemActivate
        Dim tool As Type = mTools.SelectedItems(0).Tag.GetType()
        If tool Is GetType(CustomPointerControl) Then Exit Sub
        If mShowButtonMessage Then
            mShowButtonMessage = New DesignerButtonMessage().ShowDialog(Me) = DialogResult.Yes
        End If

        Dim element As Control = CType(Activator.CreateInstance(tool), Control)
        ' New elements go down the free right-hand side, one under the other.
        element.Location = New Point(350, 250 + 40 * (mNewElements Mod 4))
        mNewElements += 1
        Controls.Add(element)
        element.BringToFront()
        Attach(element)
        CType(element, ICustomControl).PopulateTagWithNewObject()

        Dim newField As ControlBaseWithLabel = TryCast(element.Tag, ControlBaseWithLabel)
        If newField IsNot Nothing AndAlso Not TypeOf element Is CustomLabelControl Then
            If newField.DataSource = "" Then newField.DataSource = "Field" & Controls.Count
            newField.LabelLeft = element.Left
            newField.LabelTop = element.Top - 16
            AddElement(New CustomLabelControl, newField)
        End If
    End Sub
End Class
