Imports System.Threading.Thread
Imports System.Windows.Forms.SystemInformation

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cmdGO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGO.Click
        ' Both inputs parse with the current culture, so the date format follows regional
        ' settings.
        Dim loc As System.IFormatProvider = CurrentThread.CurrentCulture

        ' Any failure shows its message in labDate in place of the previous date.
        Try
            ' The server is this machine's own name, using Windows authentication.
            Dim Chaine_de_connexion As String = _
            "Data Source=" + ComputerName + "; " + _
            "Initial Catalog=Commandes; Integrated Security=SSPI"

            Dim Numero_de_client As Integer = _
            Integer.Parse(txtNombreA.Text, loc)

            Dim Nouvelle_date As DateTime = _
            DateTime.Parse(txtDate.Text, loc)

            Dim Obj As New ClasseJSharp.OperationJS
            Nouvelle_date = Obj.Travail(Numero_de_client, _
                        Nouvelle_date, Chaine_de_connexion)

            labDate.Text = Nouvelle_date.ToString()

        Catch ex As Exception
            labDate.Text = ex.Message
        End Try
    End Sub

End Class
