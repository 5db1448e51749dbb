Imports System.IO
Imports System.Xml

''' <summary>
''' The jobs that move older data forward, through the started site: the home page's one-time
''' move of ~/Applications/App_Data, upgrading one older web application and migrating all of
''' them (Modules/Applications/ManageWebApplications.aspx). Each test makes its older data and puts
''' the site's data files back afterwards.
''' </summary>
<Collection("Manager site")>
Public Class MigrationTests
    ''' <summary>
    ''' Both callback jobs tested here, btnUpgradeSite and btnMigrateAllSites, are posted to this
    ''' one page, and their replies are script text that calls back into SiteManager.
    ''' </summary>
    Private Const Page As String = "/Modules/Applications/ManageWebApplications.aspx"
    Private ReadOnly _site As ManagerSiteFixture
    Private ReadOnly _oldApp As String

    Public Sub New(site As ManagerSiteFixture)
        _site = site
        ' Old92 is also the name that AddOlderApplication gives the virtual directory and the
        ' Sites.xml entry, so all three point at the same folder, which Keeping deletes after each
        ' test.
        _oldApp = Path.Combine(_site.AppsFolder, "Old92")
    End Sub

    ''' <summary>Keeps the named files' text and gives it back when the action is done.</summary>
    Private Sub Keeping(files As String(), action As Action)
        ' Every file is read before the action runs, so a missing file throws before anything is
        ' changed. A name given twice is read twice and stored once.
        Dim saved As New Dictionary(Of String, String)
        For Each name As String In files
            saved(name) = File.ReadAllText(name)
        Next
        ' The Finally runs even when an assertion inside the action fails. It writes each saved
        ' text back and then removes the Old92 folder, whether or not the test created it.
        Try
            action()
        Finally
            For Each entry As KeyValuePair(Of String, String) In saved
                File.WriteAllText(entry.Key, entry.Value)
            Next
            If Directory.Exists(_oldApp) Then Directory.Delete(_oldApp, True)
        End Try
    End Sub

    Private Function DataFile(name As String) As String
        Return Path.Combine(_site.DataFolder, name)
    End Function

    ''' <summary>
    ''' An application made by the older version (its folder only when withFolder), with its
    ''' virtual directory and its entry (version 9.2) in Sites.xml; returns its ID.
    ''' </summary>
    Private Function AddOlderApplication(withFolder As Boolean) As String
        ' When withFolder is False, only the registrations are written and the physical path
        ' points at nothing, which the last test relies on.
        If withFolder Then
            Directory.CreateDirectory(Path.Combine(_oldApp, "JavaScript"))
            Directory.CreateDirectory(Path.Combine(_oldApp, "App_Code"))
            Directory.CreateDirectory(Path.Combine(_oldApp, "images"))
            File.WriteAllText(Path.Combine(_oldApp, "JavaScript", "WebMapApp.js"), "// older")
            File.WriteAllText(Path.Combine(_oldApp, "App_Code", "MapIdentify.cs"), "// older")
            ' The assembly reference carries Version=9.2.0.1324, the text the upgrade test later
            ' finds in web.config.bak inside the backup.
            File.WriteAllText(Path.Combine(_oldApp, "web.config"), "<configuration><system.web><compilation><assemblies>" &
                "<add assembly=""ESRI.ArcGIS.ADF.Web.UI.WebControls, Version=9.2.0.1324, Culture=neutral"" />" &
                "</assemblies></compilation><pages /></system.web></configuration>")
            File.WriteAllText(Path.Combine(_oldApp, "default.aspx"),
                File.ReadAllText(Path.Combine(_site.DataFolder, "Templates", "CSharp", "default.aspx")).Replace("Version=9.3.0.0", "Version=9.2.0.1324"))
        End If
        Dim metabase As New XmlDocument()
        ' The virtual directory is added under /Metabase/Site. If that node is missing,
        ' SelectSingleNode returns Nothing and AppendChild throws.
        metabase.Load(DataFile("Metabase.xml"))
        Dim virtualDirectory As XmlElement = metabase.CreateElement("VirtualDirectory")
        virtualDirectory.SetAttribute("Name", "Old92")
        virtualDirectory.SetAttribute("Path", _oldApp)
        metabase.SelectSingleNode("/Metabase/Site").AppendChild(virtualDirectory)
        metabase.Save(DataFile("Metabase.xml"))

        ' A new GUID on each call keeps entries from different tests apart. It is the value the
        ' upgrade callback's siteID argument names.
        Dim id As String = Guid.NewGuid().ToString()
        Dim sites As New XmlDocument()
        sites.Load(DataFile("Sites.xml"))
        Dim entry As XmlDocumentFragment = sites.CreateDocumentFragment()
        entry.InnerXml = String.Format("<Site><ID>{0}</ID><Name>Old92</Name><Host>localhost</Host><Port>8080</Port><HttpScheme>http://</HttpScheme><Path>Old92</Path><PhysicalPath>{1}</PhysicalPath><Author /><LastModified /><Description /><InternetHost>localhost</InternetHost><ADFVersion>9.2.0.0</ADFVersion></Site>", id, _oldApp)
        sites.DocumentElement.AppendChild(entry)
        sites.Save(DataFile("Sites.xml"))
        Return id
    End Function

    <Fact>
    Public Sub TheHomePageMovesAndConvertsTheOlderDataOnce()
        ' This is the older install's Applications folder, whose App_Data the home page moves into
        ' the site's data folder.
        Dim older As String = Path.Combine(_site.Root, "003_ASP", "src", "Applications")
        ' When this marker file exists, the home page does not migrate again. It is deleted in the
        ' Finally below, so the next run starts from a first load.
        Dim marker As String = DataFile("migrate92_93.txt")
        ' Writes old-style connections and a one-site Sites.xml. The site name is a parameter so
        ' the second load, given "Roads", can be told apart from the first.
        Dim makeOlder As Action(Of String) =
            Sub(siteName As String)
                Directory.CreateDirectory(Path.Combine(older, "App_Data"))
                File.WriteAllText(Path.Combine(older, "App_Data", "ServerConnectionInfo.xml"), "<ServerConnections>" &
                    "<Connection type=""ArcIMS"" hostName=""imshost"" connectionType=""Tcp"" port=""5300"" identity=""maps\bob:pw"" />" &
                    "<Connection type=""ArcGIS Server Local"" hostName=""gishost"" identity=""maps\al:pw"" /></ServerConnections>")
                File.WriteAllText(Path.Combine(older, "App_Data", "Sites.xml"),
                    "<Sites><Site><Name>" & siteName & "</Name><Host>localhost</Host><Port>8085</Port><Path>C:\Inetpub\" & siteName & "</Path></Site></Sites>")
            End Sub
        ' The migration rewrites both of these data files, so Keeping puts them back.
        Keeping({DataFile("Sites.xml"), DataFile("ServerConnectionInfo.xml")},
            Sub()
                Try
                    makeOlder("Parcels")
                    ' Loading the home page is what triggers the one-time move.
                    _site.Fetch("/Default.aspx")

                    ' App_Data being gone shows that it was moved, not copied.
                    Assert.False(Directory.Exists(Path.Combine(older, "App_Data")))
                    Assert.Contains("Migrating web applications", File.ReadAllText(marker))
                    Dim sources As String = File.ReadAllText(DataFile("ServerConnectionInfo.xml"))
                    ' As a worked case, hostName imshost with port 5300 becomes Definition
                    ' "imshost@5300" and keeps its identity. The local server connection on the
                    ' next line keeps only its host and loses its identity.
                    Assert.Contains("<DataSource Type=""ArcIMS"" Definition=""imshost@5300"" Identity=""maps\bob:pw"" />", sources)
                    Assert.Contains("<DataSource Type=""ArcGIS Server Local"" Definition=""gishost"" />", sources)
                    Dim settings As New XmlDocument()
                    settings.Load(Path.Combine(_site.Root, "003_ASP", "src", "web.config"))
                    ' The ArcGIS Online endpoint is read from the manager's own web.config, so the
                    ' test expects whatever value is configured there rather than a fixed one.
                    Dim online As String = settings.SelectSingleNode("//appSettings/add[@key='ArcGISOnline_EndPoint']/@value").Value
                    Assert.Contains("<DataSource Type=""ArcGIS Server Internet"" Definition=""" & online & """ />", sources)
                    Dim sites As String = File.ReadAllText(DataFile("Sites.xml"))
                    ' The \s* lets the elements be indented or split over lines in the rewritten
                    ' Sites.xml.
                    Assert.Matches("<Name>Parcels</Name>\s*<Host>localhost</Host>\s*<Port>8085</Port>", sites)
                    Assert.Contains("<ADFVersion>9.2.0.0</ADFVersion>", sites)

                    ' the marker keeps a second load from running it again
                    makeOlder("Roads")
                    _site.Fetch("/Default.aspx")

                    ' On the second load App_Data is left where it is and Roads is never added,
                    ' because the marker is already present.
                    Assert.True(Directory.Exists(Path.Combine(older, "App_Data")))
                    Assert.DoesNotContain("Roads", File.ReadAllText(DataFile("Sites.xml")))
                Finally
                    ' This runs inside Keeping's action, so the older folder and the marker are
                    ' removed before Keeping restores the data files.
                    If Directory.Exists(older) Then Directory.Delete(older, True)
                    File.Delete(marker)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub UpgradingAnOlderApplicationBacksItUpAndRebuildsItFromTheTemplate()
        ' saving the upgraded application writes its own web.config, not the manager's
        Dim managerConfig As String = File.ReadAllText(Path.Combine(_site.Root, "003_ASP", "src", "web.config"))
        ' Sites.xml and Metabase.xml are saved because AddOlderApplication writes to both.
        Keeping({DataFile("Sites.xml"), DataFile("Metabase.xml")},
            Sub()
                ' The folder is created this time, so there are files to back up.
                Dim id As String = AddOlderApplication(True)
                Dim argument As String = "siteID=" & id & "&templateLanguage=C#&isApplyingSecurity=false"

                ' A successful upgrade replies with a call to SiteManager.UpgradeOnSuccess.
                Dim reply As String = _site.Callback(Page, "btnUpgradeSite", argument)

                Assert.Contains("SiteManager.UpgradeOnSuccess(", reply)
                ' The backup sits inside the application. Each file keeps its relative path with
                ' .bak appended, for example JavaScript/WebMapApp.js becomes
                ' JavaScript/WebMapApp.js.bak.
                Dim backup As String = Path.Combine(_oldApp, "92ManagerBackupUpgrade")
                Assert.Equal("// older", File.ReadAllText(Path.Combine(backup, "JavaScript", "WebMapApp.js.bak")))
                Assert.Contains("Version=9.2.0.1324", File.ReadAllText(Path.Combine(backup, "web.config.bak")))
                Assert.False(Directory.Exists(Path.Combine(_oldApp, "JavaScript")))
                Assert.Contains("Version=9.3.0.0", File.ReadAllText(Path.Combine(_oldApp, "web.config")))
                Assert.Contains("ID=""MapResourceManager2""", File.ReadAllText(Path.Combine(_oldApp, "default.aspx")))
                Assert.Equal(managerConfig, File.ReadAllText(Path.Combine(_site.Root, "003_ASP", "src", "web.config")))

                ' a second upgrade finds the backup made already
                Dim again As String = _site.Callback(Page, "btnUpgradeSite", argument)
                Assert.Contains("SiteManager.UpgradeOnError('The file ", again)
                Assert.Contains("default.aspx.bak\u0027 already exists.", again)
            End Sub)
    End Sub

    <Fact>
    Public Sub MigratingAllApplicationsUpgradesTheOlderOnesInPlace()
        Keeping({DataFile("Sites.xml"), DataFile("Metabase.xml")},
            Sub()
                ' Migrate-all takes an empty argument, so the returned ID is not needed here.
                AddOlderApplication(True)

                Dim reply As String = _site.Callback(Page, "btnMigrateAllSites", "")

                ' A first argument of true to MigrateApps_OnReturn signals success. The log line
                ' "Updating Site Old92" shows the site was processed.
                Assert.Contains("SiteManager.MigrateApps_OnReturn(true,", reply)
                Assert.Contains("Updating Site Old92", reply)
                ' This job uses a different backup folder from the single upgrade. It copies files
                ' under their own names, App_Code/MapIdentify.cs for example, and only web.config
                ' gets .bak.
                Dim backup As String = Path.Combine(_oldApp, "_92upgradebackup")
                ' log.txt must end with the completion line plus a newline, so a log that stops
                ' early fails this check.
                Assert.EndsWith("9.3 upgrade complete." & Environment.NewLine, File.ReadAllText(Path.Combine(backup, "log.txt")))
                Assert.Equal("// older", File.ReadAllText(Path.Combine(backup, "App_Code", "MapIdentify.cs")))
                Assert.True(File.Exists(Path.Combine(backup, "web.config.bak")))
                Dim config As String = File.ReadAllText(Path.Combine(_oldApp, "web.config"))
                ' The application's web.config is merged in place, gaining the
                ' System.Web.Extensions assembly and the esri tag prefix.
                Assert.Contains("<add assembly=""System.Web.Extensions,", config)
                Assert.Contains("<add tagPrefix=""esri""", config)
                ' Each path is also the assertion message, so a failure names the missing file.
                For Each copied As String In {"App_Code/MapIdentifyControl.cs", "JavaScript/MapIdentify.js", "JavaScript/display_measure.js", "images/crosshair.png"}
                    Assert.True(File.Exists(Path.Combine(_oldApp, copied)), copied)
                Next
                ' No 9.2 version remains in Sites.xml once the application is migrated.
                Assert.DoesNotContain("<ADFVersion>9.2", File.ReadAllText(DataFile("Sites.xml")))
            End Sub)
    End Sub

    <Fact>
    Public Sub AnApplicationFolderThatDoesNotExistGivesItsError()
        Keeping({DataFile("Sites.xml"), DataFile("Metabase.xml")},
            Sub()
                ' The application is registered, but its folder is never made.
                Dim id As String = AddOlderApplication(False)

                Dim upgradeReply As String = _site.Callback(Page, "btnUpgradeSite", "siteID=" & id & "&templateLanguage=C#&isApplyingSecurity=false")
                Dim migrateReply As String = _site.Callback(Page, "btnMigrateAllSites", "")

                ' Both jobs report failure: the upgrade names the missing physical path, and
                ' migrate-all returns false.
                Assert.Contains("SiteManager.UpgradeOnError('Unable to locate website physical path", upgradeReply)
                Assert.Contains("SiteManager.MigrateApps_OnReturn(false,", migrateReply)
                ' a failed application keeps its older version, to be migrated again
                Assert.Contains("<ADFVersion>9.2.0.0</ADFVersion>", File.ReadAllText(DataFile("Sites.xml")))
                ' Neither failed job creates the application folder.
                Assert.False(Directory.Exists(_oldApp))
            End Sub)
    End Sub
End Class
