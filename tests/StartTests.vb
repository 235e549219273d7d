Imports System.Reflection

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
        Assert.True(created >= 14, created.ToString)
    End Sub

    <Fact>
    Public Sub MainToolbarShowsItsButtons()
        Using f As New fMain
            Assert.NotNull(f.picPrefs.BackgroundImage)
            Assert.NotNull(f.Icon)
        End Using
    End Sub

End Class
