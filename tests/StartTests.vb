''' <summary>
''' Instantiates every non-abstract Form and UserControl type in the application assembly, allowing
''' non-public constructors, so a resource that fails to load fails this test. It then checks that
''' the main window's toolbar pictures and icon are present.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub EveryFormAndControlLoadsWithItsResources()
        Dim created As Integer = 0
        For Each t As Type In GetType(gApp).Assembly.GetTypes()
            If Not t.IsAbstract AndAlso (GetType(Form).IsAssignableFrom(t) OrElse GetType(UserControl).IsAssignableFrom(t)) Then
                Using c As Control = CType(Activator.CreateInstance(t, True), Control)
                    created += 1
                End Using
            End If
        Next
        ' The count guards against the reflection loop finding too few types, and the message
        ' reports the actual number.
        Assert.True(created >= 14, created.ToString)

        ' the main window's toolbar buttons are pictures: each needs its image to be seen
        Using main As New fMain
            Assert.All({main.picLogo, main.picPrefs, main.picTimeclock, main.picLinks, main.picOutlook, main.picMailbox}, Sub(p) Assert.NotNull(p.BackgroundImage))
            Assert.NotNull(main.Icon)
        End Using
    End Sub

End Class
