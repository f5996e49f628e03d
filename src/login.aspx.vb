Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.IO

Partial Class login
    Inherits System.Web.UI.Page

    Protected Sub Login1_Authenticate(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.AuthenticateEventArgs) Handles Login1.Authenticate

        'Check if user IP is blocked
        If IsBlockedIP() Then
            e.Authenticated = False
        Else
            If FormsAuthentication.Authenticate(Login1.UserName, Login1.Password) Then
                'If valid user
                e.Authenticated = True
                FormsAuthentication.RedirectFromLoginPage(Login1.UserName, False)
            Else
                e.Authenticated = False
            End If
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim UserNameText As TextBox = CType(Login1.FindControl("UserName"), TextBox)

        UserNameText.Focus()


        '************************for OAKS application ouside security process******************************************
        Dim UserID As String = Context.Request.QueryString("UserID")
        Dim Password As String
        Password = Context.Request.QueryString("Password")

        If FormsAuthentication.Authenticate(UserID, Password) Then
            'Check if user IP is blocked
            If Not IsBlockedIP() Then
                FormsAuthentication.RedirectFromLoginPage(UserID, False)
            End If
        End If


    End Sub
    Public Function IsBlockedIP() As Boolean
        Dim nIndex As Integer
        Dim IPArray() As String
        Dim strIP As String

        Dim AllowedIPs As String

        AllowedIPs = Label4.Text


        If AllowedIPs <> "" Then

            'Create IP array from IP list
            IPArray = AllowedIPs.Split(";")

        End If

        strIP = Request.ServerVariables("REMOTE_ADDR")

        'check if the IP list is blank
        If AllowedIPs = "" Then
            Label3.Text = "User IP=" & strIP & " is Blocked"
            Return True
        End If

        nIndex = 0

        For nIndex = 0 To UBound(IPArray)

            If strIP = IPArray(nIndex) Then
                Return False

            End If
        Next

        Log("User" & " " & "IP=" & strIP & " " & "Is Blocked")

        Label3.Text = "User IP=" & strIP & " is Blocked"
        Return True
    End Function
    Public Sub Log(ByVal TextValue As String)

        Dim log_path As String
        Dim log_path_old As String
        Dim objStreamWriter As StreamWriter
        Dim logFile As FileInfo

        log_path = "c:\hosting\webhost4life\member\demouser1\demowebapp\CYMasterWebAppLog.txt"
        log_path_old = "c:\hosting\webhost4life\member\demouser1\demowebapp\CYMasterWebAppLog_old.txt"

        objStreamWriter = Nothing

        Try

            'if log file does not exist
            If Not File.Exists(log_path) Then
                objStreamWriter = File.CreateText(log_path)
                objStreamWriter.WriteLine("CYMasterWebApp log Info-")
            Else
                'get log file size
                logFile = New FileInfo(log_path)

                'create a new log file when file size exceeded 4 MB
                If logFile.Length > 4000000 Then
                    'delete log_path_old if exists when file size is > 4000000
                    If File.Exists(log_path_old) Then
                        File.Delete(log_path_old)
                    End If

                    'move current log file to log_path_old when file size is > 4000000
                    File.Move(log_path, log_path_old)

                    'Open log file and add a log info
                    objStreamWriter = File.CreateText(log_path)
                    objStreamWriter.WriteLine("CYMasterWebApp log Info-")
                Else
                    'open an existing log file
                    objStreamWriter = File.AppendText(log_path)
                End If
            End If
        Catch err As IOException
        Catch ex As Exception
        End Try

        'add data to log file
        Try
            If objStreamWriter IsNot Nothing Then

                objStreamWriter.WriteLine(TextValue)

                'close file
                objStreamWriter.Close()
            End If
        Catch ex As Exception

            'Use this when testing
            Err.Raise(Err.Number, , ex.Message)

        End Try

    End Sub
End Class
