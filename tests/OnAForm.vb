' The tests open forms and answer their dialogs one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shows labels on a form as a program does, reads what they paint, and answers their dialogs.
''' </summary>
Friend Module OnAForm
    Function Shown(ByVal lbl As RalsaVex.RealLabel) As Form
        Dim f As New Form
        f.Controls.Add(lbl)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' A fixed-size label of the given size, shown on a form.
    ''' </summary>
    Function FixedLabel(ByVal width As Integer, ByVal height As Integer) As RalsaVex.RealLabel
        Dim lbl As New RalsaVex.RealLabel
        lbl.AutoSizeControl = False
        lbl.Size = New Size(width, height)
        Shown(lbl)
        Return lbl
    End Function

    ''' <summary>
    ''' What the label paints, through its Paint handler.
    ''' </summary>
    Function Drawn(ByVal lbl As RalsaVex.RealLabel) As Bitmap
        Dim bmp As New Bitmap(lbl.Width, lbl.Height)
        lbl.DrawToBitmap(bmp, New Rectangle(0, 0, lbl.Width, lbl.Height))
        Return bmp
    End Function

    ''' <summary>
    ''' The bounds of the pixels that match.
    ''' </summary>
    Function Ink(ByVal bmp As Bitmap, ByVal match As Func(Of Color, Boolean)) As Rectangle
        Dim left As Integer = bmp.Width, top As Integer = bmp.Height, right As Integer = -1, bottom As Integer = -1
        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                If match(bmp.GetPixel(x, y)) Then
                    left = Math.Min(left, x) : right = Math.Max(right, x)
                    top = Math.Min(top, y) : bottom = Math.Max(bottom, y)
                End If
            Next
        Next
        Return Rectangle.FromLTRB(left, top, right + 1, bottom + 1)
    End Function

    Function Dark(ByVal c As Color) As Boolean
        Return c.A > 128 AndAlso c.GetBrightness() < 0.3
    End Function

    Function Near(ByVal expected As Color, ByVal actual As Color) As Boolean
        Return Math.Abs(CInt(expected.R) - actual.R) < 40 AndAlso Math.Abs(CInt(expected.G) - actual.G) < 40 _
            AndAlso Math.Abs(CInt(expected.B) - actual.B) < 40 AndAlso actual.A > 200
    End Function

    ''' <summary>
    ''' Answers the modal form opened last, once it is open, as a user would.
    ''' </summary>
    Sub Answer(ByVal user As Action(Of Form))
        Dim t As New Timer
        t.Interval = 50
        AddHandler t.Tick, Sub()
                               t.Stop()
                               user(Application.OpenForms.Cast(Of Form).Last(Function(f) f.Modal))
                           End Sub
        t.Start()
    End Sub
End Module
