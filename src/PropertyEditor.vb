''' <summary>
''' The property-grid editor of RealLabel. It works on the label in context.Instance and picks the
''' edit from the property's name: a dialog of colour stops for the three gradients, a drop-down of
''' whole degrees for the angles and a drop-down of the four corners for CornerCurveType.
''' </summary>
Public Class PropertyEditor
    Inherits System.Drawing.Design.UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        If GradientPrefix(context.PropertyDescriptor.Name) Is Nothing Then
            Return System.Drawing.Design.UITypeEditorEditStyle.DropDown
        End If
        Return System.Drawing.Design.UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim edSvc As System.Windows.Forms.Design.IWindowsFormsEditorService = _
            provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService))
        Dim prefix As String = GradientPrefix(context.PropertyDescriptor.Name)
        If prefix IsNot Nothing Then
            ' The gradient properties only open this editor; their own value stays Nothing.
            Dim dlg As New GradientDialog(context.Instance, prefix)
            If edSvc.ShowDialog(dlg) = DialogResult.OK Then dlg.Apply()
            Return value
        ElseIf context.PropertyDescriptor.Name = "CornerCurveType" Then
            ' One box a corner, checked as the current value has it. The result is the sum of the
            ' checked flags.
            Dim corners As New CheckedListBox
            corners.CheckOnClick = True
            For Each corner As RealLabel.CornerCurveMode In New RealLabel.CornerCurveMode() { _
                RealLabel.CornerCurveMode.TopLeft, RealLabel.CornerCurveMode.TopRight, _
                RealLabel.CornerCurveMode.BottomLeft, RealLabel.CornerCurveMode.BottomRight}
                corners.Items.Add(corner, (value And corner) <> 0)
            Next
            edSvc.DropDownControl(corners)
            Dim sum As Integer = 0
            For Each corner As RealLabel.CornerCurveMode In corners.CheckedItems
                sum += corner
            Next
            Return CType(sum, RealLabel.CornerCurveMode)
        Else
            Dim angle As New NumericUpDown
            angle.Minimum = -360
            angle.Maximum = 360
            angle.Value = value
            edSvc.DropDownControl(angle)
            Return CInt(angle.Value)
        End If
    End Function

    ''' <summary>
    ''' The start of the names of the Colors and Pos properties that a gradient property edits, or
    ''' Nothing for the other properties.
    ''' </summary>
    Private Shared Function GradientPrefix(ByVal propertyName As String) As String
        Select Case propertyName
            Case "BackGroundGradient"
                Return "Grad"
            Case "TextColor"
                Return "TextGrad"
            Case "GlassColor"
                Return "GlassGrad"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists the colour stops of one gradient of a label, read from its prefix + "Colors" and
    ''' prefix + "Pos" properties. Apply writes them back through the label's property descriptors,
    ''' so a designer records the change. MenuCustomizer shows it too.
    ''' </summary>
    Friend Class GradientDialog
        Inherits Form

        Private lbl As RealLabel
        Private clrProp, posProp As System.ComponentModel.PropertyDescriptor
        Friend WithEvents lstStops As New ListBox
        Friend WithEvents btnAdd As New Button
        Friend WithEvents btnRemove As New Button
        Friend WithEvents btnColor As New Button
        Friend WithEvents numPos As New NumericUpDown
        Friend WithEvents btnOK As New Button
        Friend btnCancel As New Button
        Friend lblError As New Label
        Friend picker As New ColorDialog

        Private Class ColorStop
            Public Clr As Drawing.Color
            Public Position As Single

            Public Overrides Function ToString() As String
                Return Clr.Name & " at " & Convert.ToString(Position)
            End Function
        End Class

        Public Sub New(ByVal label As RealLabel, ByVal prefix As String)
            lbl = label
            Dim props As System.ComponentModel.PropertyDescriptorCollection = _
                System.ComponentModel.TypeDescriptor.GetProperties(label)
            clrProp = props(prefix & "Colors")
            posProp = props(prefix & "Pos")
            Dim clrs() As Drawing.Color = clrProp.GetValue(label)
            Dim positions() As String = CStr(posProp.GetValue(label)).Split(","c)
            For i As Integer = 0 To Math.Min(clrs.Length, positions.Length) - 1
                Dim colorStop As New ColorStop
                colorStop.Clr = clrs(i)
                colorStop.Position = Convert.ToSingle(positions(i))
                lstStops.Items.Add(colorStop)
            Next

            Text = "Gradient stops"
            FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
            ClientSize = New Drawing.Size(290, 250)
            lstStops.SetBounds(8, 8, 180, 160)
            btnAdd.SetBounds(196, 8, 86, 24)
            btnAdd.Text = "Add"
            btnRemove.SetBounds(196, 38, 86, 24)
            btnRemove.Text = "Remove"
            btnColor.SetBounds(196, 68, 86, 24)
            btnColor.Text = "Color..."
            numPos.SetBounds(196, 100, 86, 24)
            numPos.DecimalPlaces = 2
            numPos.Increment = 0.05D
            numPos.Maximum = 1
            lblError.SetBounds(8, 176, 274, 36)
            lblError.ForeColor = Drawing.Color.Red
            btnOK.SetBounds(116, 218, 80, 24)
            btnOK.Text = "OK"
            btnCancel.SetBounds(202, 218, 80, 24)
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = Windows.Forms.DialogResult.Cancel
            AcceptButton = btnOK
            CancelButton = btnCancel
            Controls.AddRange(New Control() {lstStops, btnAdd, btnRemove, btnColor, numPos, lblError, btnOK, btnCancel})
            If lstStops.Items.Count > 0 Then lstStops.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Writes the positions first, since the Pos setters do not re-render, and the colours
        ''' after, whose setters do.
        ''' </summary>
        Friend Sub Apply()
            Dim clrs(lstStops.Items.Count - 1) As Drawing.Color
            Dim positions(lstStops.Items.Count - 1) As String
            For i As Integer = 0 To lstStops.Items.Count - 1
                clrs(i) = lstStops.Items(i).Clr
                positions(i) = Convert.ToString(lstStops.Items(i).Position)
            Next
            posProp.SetValue(lbl, String.Join(",", positions))
            clrProp.SetValue(lbl, clrs)
        End Sub

        ''' <summary>
        ''' Shows a changed stop's new text in the list.
        ''' </summary>
        Private Sub ShowStop()
            lstStops.Items(lstStops.SelectedIndex) = lstStops.SelectedItem
        End Sub

        Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
            ' The new stop copies the selected one and follows it. With none selected, a white
            ' stop at 1 ends the list.
            Dim colorStop As New ColorStop
            colorStop.Clr = Drawing.Color.White
            colorStop.Position = 1
            Dim index As Integer = lstStops.Items.Count
            If lstStops.SelectedIndex >= 0 Then
                colorStop.Clr = lstStops.SelectedItem.Clr
                colorStop.Position = lstStops.SelectedItem.Position
                index = lstStops.SelectedIndex + 1
            End If
            lstStops.Items.Insert(index, colorStop)
            lstStops.SelectedIndex = index
        End Sub

        Private Sub btnColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnColor.Click
            If lstStops.SelectedIndex < 0 Then Exit Sub
            picker.Color = lstStops.SelectedItem.Clr
            If picker.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                lstStops.SelectedItem.Clr = picker.Color
                ShowStop()
            End If
        End Sub

        ''' <summary>
        ''' The blend throws unless there are as many positions as colours, at least two, running
        ''' from 0 at the first stop to 1 at the last, so OK is refused until they do.
        ''' </summary>
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            Dim n As Integer = lstStops.Items.Count
            If n < 2 OrElse lstStops.Items(0).Position <> 0 OrElse lstStops.Items(n - 1).Position <> 1 Then
                lblError.Text = "A gradient needs at least two stops, the first at 0 and the last at 1."
                Exit Sub
            End If
            DialogResult = Windows.Forms.DialogResult.OK
        End Sub

        Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
            If lstStops.SelectedIndex >= 0 Then lstStops.Items.RemoveAt(lstStops.SelectedIndex)
        End Sub

        Private Sub lstStops_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstStops.SelectedIndexChanged
            If lstStops.SelectedIndex >= 0 Then numPos.Value = lstStops.SelectedItem.Position
        End Sub

        Private Sub numPos_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles numPos.ValueChanged
            If lstStops.SelectedIndex < 0 Then Exit Sub
            lstStops.SelectedItem.Position = numPos.Value
            ShowStop()
        End Sub
    End Class

End Class
