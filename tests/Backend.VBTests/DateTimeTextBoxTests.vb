Imports Controles

Public Class DateTimeTextBoxTests

    <Fact>
    Public Sub ColourAndDateFollowTheText()
        Using Boite As New DateTimeTextBox
            Dim Jour As New Date(2002, 3, 14)
            ' Using the current culture's ToString lets the box parse the text back to the same
            ' date.
            Boite.Text = Jour.ToString()
            Assert.Equal(Color.White, Boite.BackColor)
            Assert.Equal(Jour, Boite.DateCourante)

            Boite.Text = "pas une date"
            Assert.Equal(Color.Yellow, Boite.BackColor)
            Assert.Equal("Date non valide", Assert.Throws(Of Exception)(Function() Boite.DateCourante).Message)

            ' Blank text gives red, while non-date text gives yellow; both make DateCourante
            ' throw.
            Boite.Text = "  "
            Assert.Equal(Color.Red, Boite.BackColor)
            Assert.Equal("Date non valide", Assert.Throws(Of Exception)(Function() Boite.DateCourante).Message)
        End Using
    End Sub

End Class
