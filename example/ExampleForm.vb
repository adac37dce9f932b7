''' <summary>
''' A form with RealLabels set up as a user would, a PropertyGrid on the label last clicked, and each
''' label's designer verbs on its right-click menu.
''' </summary>
Public Class ExampleForm
    Inherits Form

    Private grid As New PropertyGrid

    Public Sub New()
        Text = "RealLabel example"
        ClientSize = New Size(660, 420)
        grid.Dock = DockStyle.Right
        grid.Width = 300
        Controls.Add(grid)

        Dim plain As RalsaVex.RealLabel = NewLabel()
        plain.Text = "Plain auto-sized text"
        plain.Location = New Point(12, 12)

        Dim gradient As RalsaVex.RealLabel = NewLabel()
        gradient.AutoSizeControl = False
        gradient.Size = New Size(320, 70)
        gradient.Location = New Point(12, 50)
        gradient.GradColors = New Color() {Color.LightSkyBlue, Color.Navy}
        gradient.GradAngle = 90
        gradient.Border = RalsaVex.RealLabel.BorderType.Rounded
        gradient.CornerCurveType = RalsaVex.RealLabel.CornerCurveMode.All
        gradient.ForeColor = Color.White
        gradient.TextAlignment = ContentAlignment.MiddleCenter
        gradient.Text = "Gradient, rounded, centred"

        Dim rotated As RalsaVex.RealLabel = NewLabel()
        rotated.Font = New Font("Arial", 16, FontStyle.Bold)
        rotated.BackColor = Color.SteelBlue
        rotated.ForeColor = Color.Yellow
        rotated.Border = RalsaVex.RealLabel.BorderType.FixedSingle
        rotated.BorderWidth = 2
        rotated.TextAngle = 30
        rotated.Text = "Rotated with glass"
        rotated.GlassGradColors = New Color() {Color.FromArgb(170, Color.White), Color.FromArgb(60, Color.White)}
        rotated.ShowGlassEffect = True
        rotated.Location = New Point(12, 140)

        Dim withImage As RalsaVex.RealLabel = NewLabel()
        withImage.Image = SystemIcons.Information.ToBitmap()
        withImage.Text = "An image beside the text"
        withImage.Location = New Point(12, 320)

        grid.SelectedObject = gradient
    End Sub

    ''' <summary>
    ''' Does the host's part before the label is set up, as a forms designer does: a site, then the
    ''' designer that the label names, whose verbs fill the label's menu.
    ''' </summary>
    Private Function NewLabel() As RalsaVex.RealLabel
        Dim lbl As New RalsaVex.RealLabel
        lbl.Site = New LabelSite(lbl)
        Dim designer As ComponentDesigner = TypeDescriptor.CreateDesigner(lbl, GetType(IDesigner))
        ' The designer takes over the label's window messages, for dragging on a design surface.
        ' This form is live, so they go back to the label, and its clicks and menu work.
        Dim target As IWindowTarget = lbl.WindowTarget
        designer.Initialize(lbl)
        lbl.WindowTarget = target
        lbl.ContextMenuStrip = New ContextMenuStrip
        For Each verb As DesignerVerb In designer.Verbs
            lbl.ContextMenuStrip.Items.Add(verb.Text, Nothing, Sub(sender, e) verb.Invoke())
        Next
        AddHandler lbl.MouseDown, Sub(sender, e) grid.SelectedObject = sender
        Controls.Add(lbl)
        Return lbl
    End Function

    Public Shared Sub Main()
        Application.Run(New ExampleForm)
    End Sub

    ''' <summary>
    ''' The site a forms designer gives each component it hosts; this one offers no services.
    ''' </summary>
    Private Class LabelSite
        Implements ISite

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
                Return False
            End Get
        End Property

        Public Property Name() As String Implements ISite.Name

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return Nothing
        End Function
    End Class

End Class
