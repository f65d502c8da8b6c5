''' <summary>
''' Opens a clip through the File menu twice: Cancel must leave the button panel disabled and no
''' source, Open must enable the panel and start playback, which the Pause and Play buttons then
''' toggle.
''' </summary>
Public Class VBSimpleTests
    <Fact>
    Public Sub ChosenFileTurnsTheButtonsOnAndPlaysCancelChangesNothing()
        EnterMedia()
        Using form As New VBSimple.Form1()
            form.Show()
            Dim panel As Control = form.Controls.Find("Panel1", True)(0)
            Dim video As VideoCogControl = CType(form.Controls.Find("VideoCogControl1", True)(0), VideoCogControl)
            Dim menuOpen As MenuItem = form.Menu.MenuItems(0).MenuItems(0)

            ' Cancelling must change nothing: panel stays disabled, stream 0 keeps no source.
            Answer(Path.GetFullPath("skiing.avi"), "Cancel")
            menuOpen.PerformClick()
            Assert.False(panel.Enabled)
            Assert.Null(video.Streams(0).Source)

            Answer(Path.GetFullPath("skiing.avi"), "Open")
            menuOpen.PerformClick()
            Assert.True(panel.Enabled)
            Assert.True(video.Playing)
            ' Find with False searches only the panel's direct children.
            CType(panel.Controls.Find("ButtonPause", False)(0), Button).PerformClick()
            Assert.False(video.Playing)
            CType(panel.Controls.Find("ButtonPlay", False)(0), Button).PerformClick()
            Assert.True(video.Playing)
        End Using
    End Sub
End Class
