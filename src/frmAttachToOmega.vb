' Attaches or detaches a fixed pair of database data and log files on a local SQL Server instance,
' then records the connection string in the registry. Each button handler calls AttachToDatabase
' or DetachFromDatabase. Those build a connection to master and a stored-procedure call, then pass
' the SQL to ExecuteSQL. ExecuteSQL opens the shared cnSQL connection, runs the SQL and closes it.
' Connection strings pass through EncryptData before they are written and through DecryptData when
' they are read back.
Imports System.Data.SqlClient


Public Class frmAttachToOmega

    ''' <summary>
    ''' Shared by every SQL call: AttachToDatabase or DetachFromDatabase must assign it before
    ''' ExecuteSQL runs, because OpenConnection and CloseConnection use it without checking.
    ''' </summary>
    Dim cnSQL As SqlConnection
    Dim EncryptionPrefix As String = "Kernel32"
    Public ConnectType As Integer = 0
#Region " Encrypt and Decrypt "
    ''' <summary>
    ''' Stored values are the UTF-8 bytes of EncryptionPrefix followed by the text, Base64-encoded, e.g. "ab"
    ''' becomes the 10 bytes of "Kernel32ab", or 16 Base64 characters. Changing EncryptionPrefix makes existing
    ''' registry values unreadable.
    ''' </summary>
    Function EncryptData(ByVal Pass As String) As String
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(EncryptionPrefix & Pass))
    End Function
    Function DecryptData(ByVal Pass As String) As String
        Try
            ' Strips exactly EncryptionPrefix.Length characters, so it must match the prefix used by
            ' EncryptData.
            Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Pass)).Remove(0, EncryptionPrefix.Length)
        Catch ex As Exception
            ' Malformed Base64, or decoded text shorter than the prefix, returns this fixed
            ' message instead of throwing, so a caller may get it in place of a connection string.
            Return "Error Decrypt Data ."
        End Try
    End Function
#End Region

#Region " Attach & Detach location Data "
    ''' <summary>
    ''' Read and decoded once, when the form is created; the values the attach buttons write later
    ''' do not update this field.
    ''' </summary>
    Public SqlConnectionString As String = DecryptData(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\WelleTia\Products\SAM", "4.0", ""))

    Private Function AttachToDatabase(ByVal ServerName As String, ByVal DatabaseName As String, ByVal DatabaseAddress As String, ByVal LogFileAddress As String) As Boolean
        Try
            cnSQL = New SqlConnection("Data Source=" & ServerName & ";Initial Catalog=Master;Persist Security Info=False;Integrated Security=SSPI ")
            ' Connects to master because the target database does not exist until it is attached.
            ' Single quotes are doubled so each value fits inside its N'...' literal, e.g. O'Neil
            ' becomes O''Neil.
            Dim SQL As String = "EXEC sp_attach_db @dbname = N'" & Replace(DatabaseName, "'", "''") & "',@filename1 = N'" & Replace(DatabaseAddress, "'", "''") & "',@filename2 = N'" & Replace(LogFileAddress, "'", "''") & "'"
            Return ExecuteSQL(SQL)
        Catch ex As SqlException
            MsgBox(ex.Message)
            Return (False) 'Error
        End Try
    End Function

    Private Function DetachFromDatabase(ByVal ServerName As String, ByVal DatabaseName As String) As Boolean
        Try
            cnSQL = New SqlConnection("Data Source=" & ServerName & ";Initial Catalog=Master;Persist Security Info=False;Integrated Security=SSPI ")
            ' The second argument 'true' is sp_detach_db's skip-checks flag, so statistics are not
            ' updated before the detach.
            Dim SQL As String = "EXEC sp_detach_db '" & Replace(DatabaseName, "'", "''") & "', 'true'"
            Return ExecuteSQL(SQL)
        Catch ex As SqlException
            MsgBox(ex.Message)
            Return (False) 'Error
        End Try
    End Function

    ''' <summary>
    ''' Errors from opening or executing are shown here and turned into False, and Finally closes
    ''' the connection on both paths.
    ''' </summary>
    Function ExecuteSQL(ByVal sSql As String) As Boolean
        Try
            OpenConnection()
            Dim com As New SqlCommand(sSql)
            com.Connection = cnSQL
            com.ExecuteNonQuery()
            Return True 'Successfull
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False  'Error
        Finally
            CloseConnection()
        End Try
    End Function

    Private Sub OpenConnection()
        ' Opens only a closed connection, so a connection that is already open is not opened
        ' again.
        If cnSQL.State = ConnectionState.Closed Then
            cnSQL.Open()
        End If
    End Sub

    Private Sub CloseConnection()
        cnSQL.Close()
    End Sub

#End Region

    Private Sub btnAttachOmega_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttachOmega.Click
        ' Targets the SQLExpress named instance and looks for both files in the current working
        ' directory. The registry values are written only after the attach succeeds.
        If AttachToDatabase(".\SQLExpress", "OMEGADB", My.Computer.FileSystem.CurrentDirectory & "\OMEGADb.MDF", My.Computer.FileSystem.CurrentDirectory & "\OMEGADb_log.ldf") Then
            MsgBox("Database Attached ...", MsgBoxStyle.Information, "")
            ' Values "4.0" and "5.0" get the same connection string, one that points at the newly
            ' attached database.
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\WelleTia\Products\SAM", "4.0", EncryptData("Data Source=.\SQLExpress;Initial Catalog=OMEGADb;Persist Security Info=False;Integrated Security=SSPI "))
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\WelleTia\Products\SAM", "5.0", EncryptData("Data Source=.\SQLExpress;Initial Catalog=OMEGADb;Persist Security Info=False;Integrated Security=SSPI "))
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Detaches from the same named instance that btnAttachOmega attaches to.
        If DetachFromDatabase(".\SQLExpress", "OMEGADB") Then
            MsgBox("Database Dettached ...", MsgBoxStyle.Information, "")
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Same as btnAttachOmega_Click, but on the default local instance ".".
        If AttachToDatabase(".", "OMEGADB", My.Computer.FileSystem.CurrentDirectory & "\OMEGADb.MDF", My.Computer.FileSystem.CurrentDirectory & "\OMEGADb_log.ldf") Then
            MsgBox("Database Attached ...", MsgBoxStyle.Information, "")
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\WelleTia\Products\SAM", "4.0", EncryptData("Data Source=.;Initial Catalog=OMEGADb;Persist Security Info=False;Integrated Security=SSPI "))
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\WelleTia\Products\SAM", "5.0", EncryptData("Data Source=.;Initial Catalog=OMEGADb;Persist Security Info=False;Integrated Security=SSPI "))
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Detaches from the default instance, which pairs it with Button3.
        If DetachFromDatabase(".", "OMEGADB") Then
            MsgBox("Database Dettached ...", MsgBoxStyle.Information, "")
        End If
    End Sub
End Class
