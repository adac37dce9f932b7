Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports RalsaVex

Public Class MenuCustomizerTests
    ''' <summary>
    ''' Registering the answer first matters, because Invoke at the verb call below blocks in the
    ''' dialog's modal loop until something closes it.
    ''' </summary>
    <Fact>
    Public Sub ItsVerbsEditTheGradientsThroughTheDesigner()
        Dim lbl As New RealLabel
        Dim site As New DesignSite(lbl)
        lbl.Site = site
        ' The verb texts asserted below are the ones MenuCustomizer builds, so the designer
        ' created for the sited label is expected to be a MenuCustomizer.
        Dim designer As ComponentDesigner = TypeDescriptor.CreateDesigner(lbl, GetType(IDesigner))
        designer.Initialize(lbl)
        lbl.Font = New Font("Arial", 20, FontStyle.Bold)
        lbl.Text = "WWWW"
        lbl.BackColor = Color.White
        ' The label is put on a shown form so it has a handle and a layout before Drawn reads its
        ' pixels.
        Shown(lbl)
        Assert.Equal(New String() {"Edit Background Gradient...", "Edit Text Gradient...", "Edit Glass Gradient..."}, _
            designer.Verbs.Cast(Of DesignerVerb).Select(Function(verb) verb.Text))

        ' Answer waits 50 ms on a timer, and the timer still fires inside the modal loop of the
        ' dialog the verb opens. The nested Answer does the same for the colour picker that
        ' btnColor opens.
        Answer(Sub(form)
                   Dim dlg As PropertyEditor.GradientDialog = form
                   Answer(Sub(picker)
                              ' Red is set on the dialog's ColorDialog before OK comes back, so
                              ' btnColor_Click copies red into the selected stop. The constructor
                              ' selects stop 0, so that is the first stop.
                              dlg.picker.Color = Color.Red
                              picker.DialogResult = DialogResult.OK
                          End Sub)
                   dlg.btnColor.PerformClick()
                   ' OK is accepted only if the text gradient's stops already run from 0 to 1, so
                   ' the dialog closes with OK and EditGradient calls Apply.
                   dlg.btnOK.PerformClick()
               End Sub)
        ' Verbs(1) is "Edit Text Gradient...", which edits the TextGradColors and TextGradPos
        ' properties.
        designer.Verbs(1).Invoke()
        ' Apply sets the values through property descriptors, and the descriptors report each set
        ' to the site's change service. The names therefore arrive positions first, then colours,
        ' as Apply orders them.
        Assert.Equal(New String() {"TextGradPos", "TextGradColors"}, site.Changed)
        Dim bmp As Bitmap = Drawn(lbl)
        Dim red As Rectangle = Ink(bmp, Function(c) c.R > 200 And c.G < 60)
        ' Red ink must begin no more than 10 px right of the first dark text pixel. This places
        ' the new red stop at the start of the text gradient.
        Assert.True(red.Left < Ink(bmp, AddressOf Dark).Left + 10)
    End Sub

    ''' <summary>
    ''' What a forms designer gives a component it hosts: a site, whose change service records
    ''' the members changed.
    ''' </summary>
    Private Class DesignSite
        Implements ISite, IComponentChangeService

        ''' <summary>
        ''' Member names in the order OnComponentChanged received them.
        ''' </summary>
        Public Changed As New List(Of String)
        Private lbl As IComponent

        Public Sub New(ByVal label As IComponent)
            lbl = label
        End Sub

        Public ReadOnly Property Component() As IComponent Implements ISite.Component
            Get
                Return lbl
            End Get
        End Property

        Public ReadOnly Property Container() As IContainer Implements ISite.Container
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property DesignMode() As Boolean Implements ISite.DesignMode
            Get
                ' True makes the label behave as a component on a design surface.
                Return True
            End Get
        End Property

        Public Property Name() As String Implements ISite.Name

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            ' The site returns itself as the change service, which is how descriptor sets reach
            ' Changed. Any other service is Nothing.
            If serviceType Is GetType(IComponentChangeService) Then Return Me
            Return Nothing
        End Function

        Public Sub OnComponentChanged(ByVal component As Object, ByVal member As MemberDescriptor, ByVal oldValue As Object, ByVal newValue As Object) Implements IComponentChangeService.OnComponentChanged
            Changed.Add(member.Name)
        End Sub

        ''' <summary>
        ''' Only completed changes are recorded.
        ''' </summary>
        Public Sub OnComponentChanging(ByVal component As Object, ByVal member As MemberDescriptor) Implements IComponentChangeService.OnComponentChanging
        End Sub

        ''' <summary>
        ''' These events are required by the interface and are never raised here.
        ''' </summary>
        Public Event ComponentAdded As ComponentEventHandler Implements IComponentChangeService.ComponentAdded
        Public Event ComponentAdding As ComponentEventHandler Implements IComponentChangeService.ComponentAdding
        Public Event ComponentChanged As ComponentChangedEventHandler Implements IComponentChangeService.ComponentChanged
        Public Event ComponentChanging As ComponentChangingEventHandler Implements IComponentChangeService.ComponentChanging
        Public Event ComponentRemoved As ComponentEventHandler Implements IComponentChangeService.ComponentRemoved
        Public Event ComponentRemoving As ComponentEventHandler Implements IComponentChangeService.ComponentRemoving
        Public Event ComponentRename As ComponentRenameEventHandler Implements IComponentChangeService.ComponentRename
    End Class
End Class
