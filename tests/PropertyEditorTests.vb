Imports System.ComponentModel
Imports System.Drawing.Design
Imports RalsaVex

Public Class PropertyEditorTests
    <Fact>
    Public Sub EditsAGradientsStopsInItsDialog()
        Dim lbl As RealLabel = FixedLabel(100, 40)
        lbl.BackColor = Color.White
        ' The property name picks the editor's branch: BackGroundGradient maps to the "Grad"
        ' prefix, so the dialog edits GradColors and GradPos.
        Dim grid As New GridContext(lbl, "BackGroundGradient")
        Assert.Equal(UITypeEditorEditStyle.Modal, grid.Editor.GetEditStyle(grid))
        ' The answer must be queued before EditValue, which blocks in GridContext.ShowDialog until
        ' the dialog closes.
        Answer(Sub(form)
                   Dim dlg As PropertyEditor.GradientDialog = form
                   ' The expected result "0,0.5,1" after one added stop implies two stops at 0 and
                   ' 1 by default. Index 1 is the stop at 1.
                   dlg.lstStops.SelectedIndex = 1
                   Answer(Sub(picker)
                              dlg.picker.Color = Color.Blue
                              picker.DialogResult = DialogResult.OK
                          End Sub)
                   dlg.btnColor.PerformClick()
                   ' Add copies the blue stop at 1, inserts it after it and selects it. The list
                   ' becomes: first stop at 0, blue at 1, blue at 1.
                   dlg.btnAdd.PerformClick()
                   dlg.lstStops.SelectedIndex = 1
                   ' Setting numPos raises ValueChanged, which writes 0.5 into the selected stop,
                   ' giving 0, blue at 0.5, blue at 1.
                   dlg.numPos.Value = 0.5D
                   dlg.btnOK.PerformClick()
               End Sub)
        ' The gradient branch returns the value it was given. The change lands on the label only
        ' through Apply.
        grid.Editor.EditValue(grid, grid, Nothing)
        Assert.Equal("0,0.5,1", lbl.GradPos)
        Dim bmp As Bitmap = Drawn(lbl)
        Assert.True(Near(Color.White, bmp.GetPixel(1, 35)))
        ' From half the width (x = 50) to the end both stops are blue, so x = 60 and x = 98 are
        ' blue while x = 1 keeps the first stop's colour.
        Assert.True(Near(Color.Blue, bmp.GetPixel(60, 35)) And Near(Color.Blue, bmp.GetPixel(98, 35)))
    End Sub

    <Fact>
    Public Sub RefusesStopsThatDoNotRunFrom0To1AndCancelChangesNothing()
        Dim lbl As RealLabel = FixedLabel(100, 40)
        Dim grid As New GridContext(lbl, "GlassColor")
        Answer(Sub(form)
                   Dim dlg As PropertyEditor.GradientDialog = form
                   ' The constructor selected stop 0, so moving it to 0.2 breaks the first-at-0
                   ' rule. OK only sets lblError and the dialog stays open.
                   dlg.numPos.Value = 0.2D
                   dlg.btnOK.PerformClick()
                   Assert.True(dlg.Visible)
                   Assert.NotEqual("", dlg.lblError.Text)
                   dlg.numPos.Value = 0
                   ' After stop 0 is restored to 0 and removed, one stop is left, and OK refuses
                   ' fewer than two.
                   dlg.btnRemove.PerformClick()
                   dlg.btnOK.PerformClick()
                   Assert.True(dlg.Visible)
                   ' Cancel closes without Apply. The edits touched only the dialog's own
                   ' ColorStop objects, so the label keeps "0,1" and two colours.
                   dlg.btnCancel.PerformClick()
               End Sub)
        grid.Editor.EditValue(grid, grid, Nothing)
        Assert.Equal("0,1", lbl.GlassGradPos)
        Assert.Equal(2, lbl.GlassGradColors.Length)
    End Sub

    <Fact>
    Public Sub ChoosesAnAngleInADropDown()
        Dim lbl As New RealLabel
        ' TextAngle is neither a gradient nor CornerCurveType, so it gets the NumericUpDown
        ' drop-down limited to -360 to 360.
        Dim grid As New GridContext(lbl, "TextAngle")
        Assert.Equal(UITypeEditorEditStyle.DropDown, grid.Editor.GetEditStyle(grid))
        grid.DropDown = Sub(angle) CType(angle, NumericUpDown).Value = 90
        ' The drop-down starts at 30, the user callback sets 90, and the editor returns CInt of
        ' the control's value.
        Assert.Equal(90, grid.Editor.EditValue(grid, grid, 30))
    End Sub

    <Fact>
    Public Sub ChecksTheCornersAndReturnsTheirSum()
        Dim lbl As New RealLabel
        Dim grid As New GridContext(lbl, "CornerCurveType")
        Assert.Equal(UITypeEditorEditStyle.DropDown, grid.Editor.GetEditStyle(grid))
        grid.DropDown = Sub(control)
                            Dim corners As CheckedListBox = control
                            ' For BottomRight_TopLeft, only items 0 (TopLeft) and 3 (BottomRight)
                            ' share a bit with the value, so only they start checked.
                            Assert.Equal(New Integer() {0, 3}, corners.CheckedIndices.Cast(Of Integer))
                            ' After checking TopRight and unchecking BottomRight, TopLeft plus
                            ' TopRight is summed. That sum equals TopLeft_TopRight.
                            corners.SetItemChecked(1, True)
                            corners.SetItemChecked(3, False)
                        End Sub
        Assert.Equal(RealLabel.CornerCurveMode.TopLeft_TopRight, _
            grid.Editor.EditValue(grid, grid, RealLabel.CornerCurveMode.BottomRight_TopLeft))
    End Sub

    ''' <summary>
    ''' What a PropertyGrid hands the editor of a label's property: the context and its
    ''' IWindowsFormsEditorService, whose drop-downs the test answers.
    ''' </summary>
    Private Class GridContext
        Implements ITypeDescriptorContext, System.Windows.Forms.Design.IWindowsFormsEditorService

        ''' <summary>
        ''' This callback stands in for the user. DropDownControl runs it synchronously, so the
        ''' editor reads the control's state right after it returns.
        ''' </summary>
        Public DropDown As Action(Of Control)
        Private lbl As RealLabel
        Private descriptor As PropertyDescriptor

        Public Sub New(ByVal label As RealLabel, ByVal propertyName As String)
            lbl = label
            descriptor = TypeDescriptor.GetProperties(label)(propertyName)
        End Sub

        Public ReadOnly Property Editor() As UITypeEditor
            Get
                ' The editor comes from the property's own metadata, as a PropertyGrid gets it.
                Return descriptor.GetEditor(GetType(UITypeEditor))
            End Get
        End Property

        Public ReadOnly Property Container() As IContainer Implements ITypeDescriptorContext.Container
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Instance() As Object Implements ITypeDescriptorContext.Instance
            Get
                Return lbl
            End Get
        End Property

        Public ReadOnly Property PropertyDescriptor() As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                Return descriptor
            End Get
        End Property

        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub

        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            ' Any service request returns this object, so the editor's IWindowsFormsEditorService
            ' lookup finds the drop-down and dialog methods below.
            Return Me
        End Function

        Public Sub CloseDropDown() Implements System.Windows.Forms.Design.IWindowsFormsEditorService.CloseDropDown
        End Sub

        Public Sub DropDownControl(ByVal control As Control) Implements System.Windows.Forms.Design.IWindowsFormsEditorService.DropDownControl
            DropDown(control)
        End Sub

        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements System.Windows.Forms.Design.IWindowsFormsEditorService.ShowDialog
            ' A real modal ShowDialog, which the tests close through Answer.
            Return dialog.ShowDialog()
        End Function
    End Class
End Class
