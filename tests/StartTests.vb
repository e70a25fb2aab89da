''' <summary>
''' Checks that after Ui.Start no START FAILED message appears, the login panel is hidden and
''' Administrator is the logged-in technician.
''' </summary>
Public Class StartTests

    Public Sub New()
        Ui.Start()
    End Sub

    <Fact>
    Public Sub StartsAndLogsInWithTheSeedUser()
        Assert.DoesNotContain("START FAILED", Ui.TakeMessages())
        Assert.False(Ui.Run(Function() MyProject.Forms.mdiform.LoginPanel.Visible))
        Assert.Equal("Administrator", Ui.Run(Function() MyProject.Forms.mdiform.Technician))
    End Sub

End Class
