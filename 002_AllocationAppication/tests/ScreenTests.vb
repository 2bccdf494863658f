''' <summary>
''' Opens screen 1 modelessly, finds it as a visible Version form, and checks that Close disposes
''' it.
''' </summary>
Public Class ScreenTests

    <Fact>
    Public Sub ModelessVersionScreenStaysOpenUntilClosed()
        Session.screen.ShowScreen(1, FormHandler.SHOW_MODE_MODELESS)

        Dim version As System.Windows.Forms.Form = System.Windows.Forms.Application.OpenForms.OfType(Of AllocationAppication.Version)().Single()
        Assert.True(version.Visible)
        version.Close()
        Assert.True(version.IsDisposed)
    End Sub

End Class
