Imports WinVB

' Runs against the Commandes database through the SQL Server stand-in (stubs/start.sh).
Public Class Form1Tests

    <Fact>
    Public Sub GoShowsTheNewDateAndABadNumberShowsTheError()
        Using Fenetre As New Form1
            ' The form is shown before the test fills in its controls, which it finds by name.
            Fenetre.Show()
            Fenetre.Controls("txtNombreA").Text = "2"
            Fenetre.Controls("txtDate").Text = New Date(2002, 3, 14).ToString()
            CType(Fenetre.Controls("cmdGO"), Button).PerformClick()
            ' Number 2 on 14 March is expected to give 24 March, a move of ten days.
            Assert.Equal(New Date(2002, 3, 24).ToString(), Fenetre.Controls("labDate").Text)

            Fenetre.Controls("txtNombreA").Text = ""
            CType(Fenetre.Controls("cmdGO"), Button).PerformClick()
            ' An empty number must leave an error message in the label: not the previous date, and
            ' not empty.
            Assert.NotEqual(New Date(2002, 3, 24).ToString(), Fenetre.Controls("labDate").Text)
            Assert.NotEqual("", Fenetre.Controls("labDate").Text)
        End Using
    End Sub

End Class
