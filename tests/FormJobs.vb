Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's jobs, through its own start and its form's buttons, against the SQL Server stand-in
''' in stubs/, with the registry kept in a folder of the tests' own.
''' </summary>
Public Class FormJobs
    Const Key As String = "HKEY_LOCAL_MACHINE\SOFTWARE\WelleTia\Products\SAM"
    Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "AttachToOmega.Tests")

    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Folder, "registry"))
        Environment.SetEnvironmentVariable("NTLM_USER_FILE", Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "ntlm-user")))
        SqlServerStandIn.Start()
    End Sub

    ''' <summary>Each test starts with no stored values, nothing attached and both database files in the current directory.</summary>
    Public Sub New()
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\WelleTia", False)
        For Each attached As Dictionary(Of String, String()) In SqlServerStandIn.Instances.Values
            attached.Clear()
        Next
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Folder, "data")).FullName
        File.WriteAllText("OMEGADb.MDF", "")
        File.WriteAllText("OMEGADb_log.ldf", "")
    End Sub

    ''' <summary>Shows the form, clicks the named button and returns the texts of the message boxes it showed, closing each.</summary>
    Private Function Click(ByVal form As frmAttachToOmega, ByVal button As String) As List(Of String)
        Dim shown As New List(Of String)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           If open.GetType().Name = "MessageBoxForm" Then
                                               shown.Add(open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(open))
                                               open.Close()
                                           End If
                                       Next
                                   End Sub
            form.Show()
            timer.Start()
            CType(form.Controls(button), Button).PerformClick()
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub StartMakesTheMainFormWithItsImages()
        Dim application As Object = Activator.CreateInstance(GetType(frmAttachToOmega).Assembly.GetType("AttachToOmega.My.MyApplication"))
        application.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(application, Nothing)
        Dim form As Form = application.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(application)
        Assert.IsType(Of frmAttachToOmega)(form)
        Assert.NotNull(form.BackgroundImage)
        Assert.Equal(4, form.Controls.OfType(Of Button).Count(Function(b) b.Image IsNot Nothing))
        Assert.Equal(4, form.Controls.OfType(Of PictureBox).Count(Function(p) p.Image IsNot Nothing))
        Dim resources As Type = GetType(frmAttachToOmega).Assembly.GetType("AttachToOmega.My.Resources.Resources")
        Assert.All(resources.GetProperties(BindingFlags.NonPublic Or BindingFlags.Static).Where(Function(p) p.PropertyType Is GetType(Drawing.Bitmap)),
                   Sub(p) Assert.NotNull(p.GetValue(Nothing)))
    End Sub

    <Fact>
    Public Sub StoredConnectionStringIsReadThroughDecryptData()
        Assert.Equal("Error Decrypt Data .", New frmAttachToOmega().SqlConnectionString)
        Dim stored As String = "Data Source=.;Initial Catalog=OMEGADb;Persist Security Info=False;Integrated Security=SSPI "
        Registry.SetValue(Key, "4.0", New frmAttachToOmega().EncryptData(stored))
        Assert.Equal(stored, New frmAttachToOmega().SqlConnectionString)
    End Sub

    <Theory>
    <InlineData("btnAttachOmega", "SQLEXPRESS", ".\SQLExpress")>
    <InlineData("Button3", "MSSQLSERVER", ".")>
    Public Sub AttachRecordsTheDatabaseAndItsConnectionString(ByVal button As String, ByVal instance As String, ByVal source As String)
        Using form As New frmAttachToOmega()
            Assert.Equal({"Database Attached ..."}, Click(form, button))
            For Each attached As KeyValuePair(Of String, Dictionary(Of String, String())) In SqlServerStandIn.Instances
                Assert.Equal(attached.Key = instance, attached.Value.ContainsKey("OMEGADB"))
            Next
            Assert.Equal({Environment.CurrentDirectory & "\OMEGADb.MDF", Environment.CurrentDirectory & "\OMEGADb_log.ldf"}, SqlServerStandIn.Instances(instance)("OMEGADB"))
            Dim expected As String = form.EncryptData("Data Source=" & source & ";Initial Catalog=OMEGADb;Persist Security Info=False;Integrated Security=SSPI ")
            Assert.Equal(expected, Registry.GetValue(Key, "4.0", Nothing))
            Assert.Equal(expected, Registry.GetValue(Key, "5.0", Nothing))
        End Using
    End Sub

    <Theory>
    <InlineData("Button1", "SQLEXPRESS")>
    <InlineData("Button2", "MSSQLSERVER")>
    Public Sub DetachRemovesTheDatabase(ByVal button As String, ByVal instance As String)
        For Each attached As KeyValuePair(Of String, Dictionary(Of String, String())) In SqlServerStandIn.Instances
            attached.Value.Add("OMEGADB", {attached.Key & ".mdf", attached.Key & ".ldf"})
        Next
        Using form As New frmAttachToOmega()
            Assert.Equal({"Database Dettached ..."}, Click(form, button))
        End Using
        For Each attached As KeyValuePair(Of String, Dictionary(Of String, String())) In SqlServerStandIn.Instances
            Assert.Equal(attached.Key <> instance, attached.Value.ContainsKey("OMEGADB"))
        Next
    End Sub

    <Fact>
    Public Sub RefusalsShowTheServerMessageAndStoreNothing()
        Dim data As String = Environment.CurrentDirectory & "\OMEGADb.MDF"
        Using form As New frmAttachToOmega()
            ' Mono's SqlException.Message repeats the server's message, so each box starts with it;
            ' the connection to master is closed again after it.
            Dim connection As FieldInfo = GetType(frmAttachToOmega).GetField("cnSQL", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim refused = Sub(button As String, message As String)
                              Assert.StartsWith(message, Assert.Single(Click(form, button)))
                              Assert.Equal(ConnectionState.Closed, CType(connection.GetValue(form), SqlClient.SqlConnection).State)
                          End Sub
            refused("Button2", "The database 'OMEGADB' does not exist. Supply a valid database name. To see available databases, use sys.databases.")
            SqlServerStandIn.Instances("MSSQLSERVER").Add("OTHER", {data, Environment.CurrentDirectory & "\OMEGADb_log.ldf"})
            refused("btnAttachOmega", "Unable to open the physical file """ & data & """. Operating system error 32: ""32(The process cannot access the file because it is being used by another process.)"".")
            SqlServerStandIn.Instances("SQLEXPRESS").Add("omegadb", {"elsewhere.mdf", "elsewhere.ldf"})
            refused("btnAttachOmega", "Database 'OMEGADB' already exists. Choose a different database name.")
            File.Delete("OMEGADb.MDF")
            SqlServerStandIn.Instances("MSSQLSERVER").Clear()
            refused("Button3", "Unable to open the physical file """ & data & """. Operating system error 2: ""2(The system cannot find the file specified.)"".")
        End Using
        Assert.Null(Registry.GetValue(Key, "4.0", Nothing))
        Assert.Null(Registry.GetValue(Key, "5.0", Nothing))
        Assert.Equal(1, SqlServerStandIn.Instances("SQLEXPRESS").Count)
        Assert.Empty(SqlServerStandIn.Instances("MSSQLSERVER"))
    End Sub
End Class
