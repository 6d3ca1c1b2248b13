Imports System.IO
Imports System.Xml
Imports Commandes.DataClasses
Imports ServiceCommandes

' Starts the service as mono-service does (OnStart, in the working directory of the service),
' against the Commandes database through the SQL Server stand-in (stubs/start.sh).
Public Class CommandesXMLTests

    ''' <summary>
    ''' The test creates this folder under a fresh temporary directory and makes that directory the
    ''' working directory, so it expects the exported file inside the temporary tree.
    ''' </summary>
    Const Dossier As String = "D:\DEVDAYS 2002\Track03\Demos\Demo05\FichiersXML"

    <Fact>
    Public Sub APendingOrderBecomesAnXmlFileAndIsMarkedExported()
        Dim Connexion As String = Information.BuildConnectionString("localhost", "Commandes", "account", "password")
        Dim Repertoire As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(Path.Combine(Repertoire, Dossier))
        Dim Precedent As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Repertoire
        Dim Service As New CommandesXML
        ' OnStart is protected on ServiceBase, so it is reached by reflection with NonPublic and
        ' Instance flags; Invoke calls the most-derived override, which is the one in
        ' CommandesXML.
        Dim Demarrage As Reflection.MethodInfo = GetType(ServiceProcess.ServiceBase).GetMethod("OnStart", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' OnStart takes a string array; an empty one stands for a start with no arguments.
        Demarrage.Invoke(Service, New Object() {New String() {}})
        ' The service is already running here, so the Finally block always stops it and restores
        ' the working directory, even when an assertion fails.
        Try
            Dim Vente As New Parameters.spI_tVente
            Vente.ConnectionString = Connexion
            Vente._Ven_StrNomClient = "Martin"
            Vente._Ven_DatVente = New Date(1990, 5, 6, 7, 8, 9)
            Vente._Ven_StrProduit = "Gomme"
            Vente._Ven_LngQuantite = 7
            ' The row starts with status 0, and the test then waits for it to become 1 once the
            ' service has written the XML file.
            Vente._Ven_LngStatus = 0
            Assert.True(New StoredProcedures.spI_tVente().Execute(Vente))

            Dim Lecture As New Parameters.spS_tVente
            Lecture.ConnectionString = Connexion
            ' The read below needs _Ven_GuidID to hold the new row's identifier once the insert
            ' has run; it is passed as its 16-byte array.
            Lecture._Ven_GuidID = CType(Vente._Ven_GuidID, Guid).ToByteArray()
            Dim Lignes As DataSet = Nothing
            ' Polling every 200 ms for up to 30 s gives about 150 reads; the loop also ends at the
            ' deadline, so the assertion after it is what reports a timeout.
            Dim Fin As Date = Date.Now.AddSeconds(30)
            Do
                Threading.Thread.Sleep(200)
                ' Cleared before each read so that every attempt gets a fresh DataSet rather than
                ' the previous one.
                Lignes = Nothing
                Assert.True(New StoredProcedures.spS_tVente().Execute(Lecture, Lignes))
            Loop Until Lignes.Tables(0).Rows(0)("Ven_LngStatus") = 1 OrElse Date.Now > Fin
            Assert.Equal(1, CInt(Lignes.Tables(0).Rows(0)("Ven_LngStatus")))

            Dim Commande As New XmlDocument
            ' The file name is "Commande " plus the identifier in its default hyphenated form,
            ' then ".xml".
            Commande.LoadXml(File.ReadAllText(Path.Combine(Repertoire, Dossier, "Commande " & Vente._Ven_GuidID.ToString() & ".xml")))
            ' Date.Parse uses the current culture, and the comparison covers the seconds too.
            Assert.Equal(New Date(1990, 5, 6, 7, 8, 9), Date.Parse(Commande.SelectSingleNode("/Commande/DateVente").InnerText))
            Assert.Equal("7", Commande.SelectSingleNode("/Commande/Quantite").InnerText)
            Assert.Equal("Martin", Commande.SelectSingleNode("/Commande/Client").InnerText)
            Assert.Equal("Gomme", Commande.SelectSingleNode("/Commande/Produit").InnerText)
        Finally
            GetType(ServiceProcess.ServiceBase).GetMethod("OnStop", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Service, Nothing)
            ' Gives the stopped service a second to wind down before the working directory changes
            ' back.
            Threading.Thread.Sleep(1000)
            Environment.CurrentDirectory = Precedent
        End Try
    End Sub

    <Fact>
    Public Sub TheInstallerNamesTheServiceAsTheServiceNamesItself()
        Dim Installateur As New ProjectInstaller
        ' Single throws unless there is exactly one ServiceInstaller, and the same holds for the
        ' ServiceProcessInstaller below.
        Dim Service As ServiceProcess.ServiceInstaller = Installateur.Installers.OfType(Of ServiceProcess.ServiceInstaller)().Single()
        Assert.Equal(New CommandesXML().ServiceName, Service.ServiceName)
        Assert.Equal(ServiceProcess.ServiceAccount.LocalSystem, Installateur.Installers.OfType(Of ServiceProcess.ServiceProcessInstaller)().Single().Account)
    End Sub

End Class
