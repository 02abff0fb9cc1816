Imports System.Net
Imports System.Threading.Tasks

''' <summary>
''' Version check: the update file is served on 127.0.0.1 by an HttpListener started here, and the
''' AdresseInternet setting points at it (never at the code's address).
''' </summary>
Public Class ControleVersionTests

    <Fact>
    Public Sub CreationBlocCoupeChaqueLigneAuPremierEgal()
        ' The lines test the parsing rules one by one. The "#" line and the "=sans clé" line,
        ' which has no key, give no entry. Keys are trimmed and upper-cased, and values are
        ' trimmed. Only the first "=" splits a line, so the query in the Adresse value keeps its
        ' own "=" signs. "COMMENT2 =" gives an empty value, and keys stay in file order.
        Dim fichier = Path.GetTempFileName()
        File.WriteAllLines(fichier, {"# fichier de mise à jour", " version =  2.1.3 ", "Adresse = http://h.example/maj?f=Update.txt&v=2",
                                     "COMMENT1 = Nouvelle version : voir le site", "=sans clé", "COMMENT2 ="})
        Dim bloc As New Dictionary(Of String, String)
        ' VB cannot begin a statement with New, hence Call.
        Call New cls_LinesOfFile(fichier).CreationBloc(bloc)
        Assert.Equal({"VERSION", "ADRESSE", "COMMENT1", "COMMENT2"}, bloc.Keys)
        Assert.Equal({"2.1.3", "http://h.example/maj?f=Update.txt&v=2", "Nouvelle version : voir le site", ""}, bloc.Values)
    End Sub

    <Fact>
    Public Sub VerifierMaintenantCompareLaVersionDuFichierEnLigne()
        ' The server lambda captures contenu, so each request is answered with whatever the loop
        ' body last assigned.
        Dim f = UI.MainForm(), contenu = ""
        ' Binding to port 0 makes the system pick a free port, and the listener is stopped at once
        ' so HttpListener can take that port.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start() : Dim port = CType(l.LocalEndpoint, IPEndPoint).Port : l.Stop()
        Dim serveur As New HttpListener, demandes As New List(Of String)
        serveur.Prefixes.Add("http://127.0.0.1:" & port & "/")
        serveur.Start()
        ' GetContext blocks on a pool thread until a request arrives. Once serveur.Stop or Close
        ' runs, it throws, and the empty Catch ends the loop quietly.
        Task.Run(Sub()
                     Try
                         Do
                             Dim ctx = serveur.GetContext(), octets = Text.Encoding.UTF8.GetBytes(contenu)
                             demandes.Add(ctx.Request.Url.AbsolutePath)
                             ctx.Response.OutputStream.Write(octets, 0, octets.Length)
                             ctx.Response.Close()
                         Loop
                     Catch
                     End Try
                 End Sub)
        ' The Finally block's Reload puts this setting back, so other tests see the saved address.
        PropSection.My.MySettings.Default("AdresseInternet") = "http://127.0.0.1:" & port & "/maj"
        UI.Messages.Clear()
        Try
            ' Newer: a greater part, or the same parts and more of them.
            For Each v In {"1.0.1", "1.0.0.1"}
                contenu = "VERSION = " & v & vbLf & "COMMENT1 = Version " & v & " disponible" & vbLf & "COMMENT5 = Voir http://127.0.0.1/maj?v=" & v
                UI.Run(Sub()
                           f.Menu_NewVersionNow.PerformClick()
                           Dim fenetre = Application.OpenForms.OfType(Of Frm_NewVersion).Single()
                           Assert.Equal(vbLf & "Version " & v & " disponible." & vbLf & "Voir http://127.0.0.1/maj?v=" & v, fenetre.RichTextBox.Text)
                           fenetre.Close()
                       End Sub)
            Next
            ' Not newer: the same version, or an older one whose later parts are greater.
            For Each v In {"1.0.0", "0.9.9"}
                contenu = "VERSION = " & v & vbLf & "COMMENT1 = Version " & v
                UI.Run(Sub() f.Menu_NewVersionNow.PerformClick())
            Next
            ' With the server stopped, the third click cannot read the file and yields the third
            ' expected message.
            serveur.Stop()
            UI.Run(Sub() f.Menu_NewVersionNow.PerformClick())
            Assert.Equal({"La version actuelle (v1.0.0) est la plus récente", "La version actuelle (v1.0.0) est la plus récente",
                          "Problème de lecture du fichier version sur internet"}, UI.Messages)
            ' Every request used the same path: the path of AdresseInternet followed by
            ' Update_PropSection.txt.
            Assert.Equal("/maj/Update_PropSection.txt", demandes.Distinct().Single())
            Assert.Empty(Application.OpenForms.OfType(Of Frm_NewVersion))
        Finally
            serveur.Close()
            PropSection.My.MySettings.Default.Reload()
        End Try
    End Sub

End Class
