''' <summary>
''' Drives the programs as a user does: started in media/, where run.sh puts their files, with the
''' message loop pumped and the next modal dialog answered.
''' </summary>
Public Module Helpers
    Public Sub EnterMedia()
        Environment.CurrentDirectory = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../media")
    End Sub

    Public Sub Pump(ByVal milliseconds As Integer)
        Dim clock As Stopwatch = Stopwatch.StartNew()
        While clock.ElapsedMilliseconds < milliseconds
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

    ''' <summary>
    ''' Once a modal dialog is up, types text (unless Nothing) into its editable combo box and
    ''' presses the button with the given caption.
    ''' </summary>
    Public Sub Answer(ByVal text As String, ByVal button As String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Nothing
                                   For Each form As Form In Application.OpenForms
                                       If form.Modal Then dialog = form
                                   Next
                                   If dialog Is Nothing Then Return
                                   timer.Dispose()
                                   For Each control As Control In dialog.Controls
                                       If text IsNot Nothing AndAlso TypeOf control Is ComboBox AndAlso CType(control, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then control.Text = text
                                   Next
                                   For Each control As Control In dialog.Controls
                                       If control.Text = button Then CType(control, Button).PerformClick()
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' The control's picture as it is painted, at the size of its frames.
    ''' </summary>
    Public Function Picture(ByVal control As VideoCogControl) As Bitmap
        Picture = New Bitmap(control.Width, control.Height)
        control.DrawToBitmap(Picture, New Rectangle(0, 0, control.Width, control.Height))
    End Function
End Module
