Imports System.ServiceProcess
Imports System.ComponentModel
Imports System.Timers
Imports System.Xml
Imports System.IO
Imports Commandes

Public Class CommandesXML
    Inherits System.ServiceProcess.ServiceBase

    ' The main entry point for the process
    Shared Sub Main()
        System.ServiceProcess.ServiceBase.Run(New CommandesXML)
    End Sub

#Region " Component Designer generated code "

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Service overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.ServiceName = "CommandesXML"
    End Sub

#End Region

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so a Travail call lasting over
    ''' 500 ms would overlap the next one: Travail holds MonTimer's lock while it works.
    ''' </summary>
    Dim MonTimer As New System.Timers.Timer
    Dim ConnectionString As String

    ''' <summary>
    ''' Polls twice a second; AutoReset keeps the timer firing until OnStop stops it. The login
    ''' is the service's Account and Password settings (ServiceCommandes.exe.config).
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)

        MonTimer.Interval = 500
        AddHandler MonTimer.Elapsed, AddressOf Travail
        MonTimer.AutoReset = True
        MonTimer.Enabled = True
        ConnectionString = Commandes.DataClasses.Information.BuildConnectionString("localhost", "Commandes", System.Configuration.ConfigurationManager.AppSettings("Account"), System.Configuration.ConfigurationManager.AppSettings("Password"))
    End Sub

    Private Sub Travail(ByVal Sender As Object, ByVal e As ElapsedEventArgs)
        ' A tick that finds the one before still at work leaves the order to it.
        If Not Threading.Monitor.TryEnter(MonTimer) Then Return
        Try
            Dim spso_xObtenirProchaineCommande As New Commandes.DataClasses.Parameters.spS_xObtenirProchaineCommande
            spso_xObtenirProchaineCommande.ConnectionString = ConnectionString
            Dim spSto_xObtenirProchaineCommande As New Commandes.DataClasses.StoredProcedures.spS_xObtenirProchaineCommande
            spSto_xObtenirProchaineCommande.Execute(spso_xObtenirProchaineCommande)
            ' The file is written before the status is changed, so if writing throws, the order stays
            ' pending and is tried again on a later tick.
            If IsNothing(spso_xObtenirProchaineCommande._Ven_GuidID) = False Then
                CreationFichier(spso_xObtenirProchaineCommande._Ven_DatVente, spso_xObtenirProchaineCommande._Ven_GuidID, spso_xObtenirProchaineCommande._Ven_LngQuantite, spso_xObtenirProchaineCommande._Ven_StrNomClient, spso_xObtenirProchaineCommande._Ven_StrProduit)
                Dim spSo_ChangerStatut As New Commandes.DataClasses.Parameters.spU_xChangerStatut
                spSo_ChangerStatut.ConnectionString = ConnectionString
                spSo_ChangerStatut._Ven_GuidID = spso_xObtenirProchaineCommande._Ven_GuidID
                Dim spSto_ChangerStatut As New Commandes.DataClasses.StoredProcedures.spU_xChangerStatut
                spSto_ChangerStatut.Execute(spSo_ChangerStatut)
            End If
        Finally
            Threading.Monitor.Exit(MonTimer)
        End Try
    End Sub

    ''' <summary>
    ''' The file name comes from the order's Guid, so writing the same order again replaces its file
    ''' instead of adding another.
    ''' </summary>
    Private Sub CreationFichier(ByVal DateVente As Date, ByVal ID As Guid, ByVal Quantite As Integer, ByVal Client As String, ByVal Produit As String)
        ' Génération du XML
        Dim nomFichier As String = "Commande " + ID.ToString + ".xml"
        ' Passing Nothing as the encoding gives UTF-8 output.
        Dim xWriter As XmlTextWriter = New XmlTextWriter(Path.Combine("D:\DEVDAYS 2002\Track03\Demos\Demo05\FichiersXML", nomFichier), Nothing)
        xWriter.Formatting = Formatting.Indented
        xWriter.WriteStartElement("Commande")
        ' DateVente is written in the XML date format, whatever the culture.
        xWriter.WriteElementString("DateVente", XmlConvert.ToString(DateVente, XmlDateTimeSerializationMode.RoundtripKind))
        xWriter.WriteElementString("Quantite", Quantite)
        xWriter.WriteElementString("Client", Client)
        xWriter.WriteElementString("Produit", Produit)
        xWriter.WriteEndElement()
        xWriter.Close()
    End Sub

    Protected Overrides Sub OnStop()
        MonTimer.AutoReset = False
        MonTimer.Enabled = False
    End Sub

End Class
