' A TextBox that re-parses its text as a date on every change. It shows red when blank, yellow
' when unparsable and white otherwise, and exposes the parsed value only while valid.
Imports System.Threading
Public Class DateTimeTextBox
       Inherits TextBox


       Public Sub New()
           ' The handler is attached before Text is set, so the initial current-time text is
           ' parsed at once and the control starts valid.
           AddHandler Me.TextChanged, AddressOf Me.TexteAChange
           Me.Text = DateTime.Now.ToString
       End Sub
       Private LaDataEstValide As Boolean = False
       Private InternalDateCourante As DateTime
       Public ReadOnly Property DateCourante() As Object
           Get
               If LaDataEstValide Then
                   Return Me.InternalDateCourante
               Else
                   ' Throws rather than returning an older, stale date.
                   Throw New Exception("Date non valide")
               End If
           End Get
       End Property

       Private Sub TexteAChange(ByVal Sender As Object, ByVal e As EventArgs)
           If Me.Text.Trim = String.Empty Then
               LaDataEstValide = False
               Me.BackColor = Color.Red
           Else
               Me.BackColor = Color.White
               Try
                   ' Parses with the same thread culture that DateTime.Now.ToString used, so the
                   ' initial text round-trips.
                   Me.InternalDateCourante = DateTime.Parse(Me.Text, Thread.CurrentThread.CurrentCulture)
                   Me.LaDataEstValide = True
               Catch
                   ' Replaces the white set above when parsing fails.
                   Me.BackColor = Color.Yellow
                   Me.LaDataEstValide = False
               End Try

           End If
       End Sub
End Class
