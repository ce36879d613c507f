' Reads facts about the running machine, user, environment and processes for the rest of the
' program. Most functions return Object and give an empty string when the underlying call fails,
' while isAdmin gives False and Process_is_running gives a count.
Imports System.Security.Principal 'Users
Imports System.Threading 'Users

Public Class Class_h_environment


    Public Shared Function computer() As Object
        Try
            computer = My.Computer.Name
        Catch ex As Exception
            Return ""
        End Try
    End Function



    Public Shared Function User() As Object
        Try
            User = System.Environment.UserName
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Shared Function isAdmin() As Boolean
        Try
            ' Setting the principal policy makes Thread.CurrentPrincipal a WindowsPrincipal so
            ' that the cast below works; the policy applies to the whole application domain.
            AppDomain.CurrentDomain.SetPrincipalPolicy(PrincipalPolicy.WindowsPrincipal)
            Dim MyPrincipal As WindowsPrincipal = CType(Thread.CurrentPrincipal, WindowsPrincipal)
            isAdmin = MyPrincipal.IsInRole(WindowsBuiltInRole.Administrator)
        Catch
            Return False
        End Try
    End Function

    Public Shared Function EnvironmentVariable(ByVal xvariable As String) As Object
        Try
            EnvironmentVariable = System.Environment.GetEnvironmentVariable(xvariable)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Shared Function OSVersion() As Object
        Try
            OSVersion = System.Environment.OSVersion
        Catch ex As Exception
            Return ""
        End Try
    End Function


    Public Shared Function Domainname() As Object
        Try
            Dim xdomainname As String = System.Environment.UserDomainName()

            ' A domain name equal to the computer name marks a local account, which is reported as
            ' an empty string.
            If xdomainname = Class_h_environment.computer Then
                Domainname = ""
            Else
                Domainname = xdomainname
            End If
        Catch ex As Exception
            Domainname = ""
        End Try
    End Function

    ''' <summary>Checks whether the Process "xprocess_name" runs
    ''' <para>0 = no process "xprocess_name" ; > 0 = Number of instances</para></summary>
    ''' <param name="xprocess_name">Name of the Process e. g. WINWORD</param>
    ''' <remarks></remarks>
    Public Shared Function Process_is_running(ByVal xprocess_name As String) As Integer
        Dim xcounter As Integer = 0
        Dim PSlist() As Process = Process.GetProcesses
        Dim i As Integer
        For i = 0 To PSlist.Length - 1
            ' The comparison ignores case, and every matching process adds one, so two running
            ' instances return 2.
            If LCase(xprocess_name) = LCase(PSlist(i).ProcessName) Then
                xcounter = xcounter + 1
            End If
        Next i
        Return xcounter
    End Function


End Class
