''' <summary>
''' The designer of RealLabel. Its verbs add the label's gradient dialogs to the design-time menu.
''' </summary>
Public Class MenuCustomizer
    Inherits System.Windows.Forms.Design.ControlDesigner

    Private menuVerbs As System.ComponentModel.Design.DesignerVerbCollection

    Public Overrides ReadOnly Property Verbs() As System.ComponentModel.Design.DesignerVerbCollection
        Get
            If menuVerbs Is Nothing Then
                menuVerbs = New System.ComponentModel.Design.DesignerVerbCollection
                menuVerbs.Add(New System.ComponentModel.Design.DesignerVerb("Edit Background Gradient...", _
                    Sub(sender, e) EditGradient("Grad")))
                menuVerbs.Add(New System.ComponentModel.Design.DesignerVerb("Edit Text Gradient...", _
                    Sub(sender, e) EditGradient("TextGrad")))
                menuVerbs.Add(New System.ComponentModel.Design.DesignerVerb("Edit Glass Gradient...", _
                    Sub(sender, e) EditGradient("GlassGrad")))
            End If
            Return menuVerbs
        End Get
    End Property

    ''' <summary>
    ''' Opens PropertyEditor's dialog on the stops of the gradient whose properties start with
    ''' prefix. OK writes them through the label's property descriptors.
    ''' </summary>
    Private Sub EditGradient(ByVal prefix As String)
        Dim dlg As New PropertyEditor.GradientDialog(Control, prefix)
        If dlg.ShowDialog() = DialogResult.OK Then dlg.Apply()
    End Sub

End Class
