' Controls the Windows service named by ServiceName from a console. Each parameterless command
' looks the service up through GetService and, when it is found, forwards to an overload that
' takes the controller and a timeout in seconds. Those overloads check a condition, send the
' control request, block until the target status is reached and print colored progress. Install
' and uninstall build an installutil argument line from the shared constants and echo the tool's
' output. RestartService runs StopService and then StartService on the same controller.
Imports System.ServiceProcess

Public Class ServiceManager

    ''' <summary>
    ''' In seconds, and used by every parameterless command; a value of 0 or less passed to an
    ''' overload means waiting with no limit instead.
    ''' </summary>
    Private Const DefaultTimeOut As Integer = 60
    ''' <summary>
    ''' Base directory of the running manager, so the service executable is expected beside it; it
    ''' is combined with ServiceFileName to form the path given to installutil.
    ''' </summary>
    Private Shared ReadOnly ServiceFilePath As String = AppDomain.CurrentDomain.BaseDirectory
    Private Shared ReadOnly ServiceFileName As String = "ValtaTro.Service.exe"
    Private Shared ReadOnly ServiceName As String = "ValtaTroAgentSvc"
    Private Shared ReadOnly ServiceAccountType As WindowsServiceAccountType = WindowsServiceAccountType.LocalSystem
    Private Shared ReadOnly InstallLogFilePath As String = "InstallLog.txt"
    Public Shared Function GetService() As ServiceController
        Return GetService(ServiceManager.ServiceName)
    End Function

    ''' <summary>
    ''' Matches without regard to case, so "valtatroagentsvc" finds ValtaTroAgentSvc. Prints a red notice
    ''' and returns Nothing when no service matches; callers must check.
    ''' </summary>
    Public Shared Function GetService(name As String) As ServiceController
        ' Enumerates every service on the local machine and lowercases both sides for the
        ' comparison; the first match wins.
        Dim services() As ServiceController = ServiceController.GetServices()

        For Each service As ServiceController In services
            If service.ServiceName.ToLower() = name.ToLower() Then
                Return service
            End If
        Next
        Console.ForegroundColor = ConsoleColor.Red
        Console.WriteLine()
        Console.WriteLine("    '{0}' service is not installed.", name)

        Return Nothing
    End Function


    Public Shared Sub ServiceStatus()
        Dim service As ServiceController = GetService()
        If service IsNot Nothing Then
            ServiceStatus(service)
        End If
    End Sub

    Public Shared Sub ServiceStatus(service As ServiceController)
        Console.WriteLine()
        Console.WriteLine("             SERVICE STATUS")
        Console.WriteLine()
        Console.WriteLine("    Name        : {0}", service.ServiceName)
        Console.WriteLine("    Description : {0}", service.DisplayName)
        Console.WriteLine("    Status      : {0}", service.Status.ToString())
        Console.WriteLine("    Type        : {0}", service.ServiceType.ToString())

        Console.WriteLine()
    End Sub

    Public Shared Sub StartService()
        Dim service As ServiceController = GetService()
        If service IsNot Nothing Then
            StartService(service, DefaultTimeOut)
        End If
    End Sub

    Public Shared Sub StartService(service As ServiceController, timeout As Integer)
        Console.WriteLine()
        ' Only a fully Stopped service is started; StartPending, Running, Paused and every other
        ' state fall to the red branch, which prints the current state instead of throwing.
        If service.Status = ServiceControllerStatus.Stopped Then
            Console.ForegroundColor = ConsoleColor.Green
            Console.WriteLine("    Starting service {0} ...", service.ServiceName)
            service.Start()
            ' With timeout 60 the call blocks up to 60 seconds and throws
            ' System.ServiceProcess.TimeoutException if Running is not reached, so the success
            ' message is skipped; zero or negative waits indefinitely.
            If timeout > 0 Then
                service.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(timeout))
            Else
                service.WaitForStatus(ServiceControllerStatus.Running)
            End If
            Console.WriteLine()
            Console.WriteLine("    Service is started.")
        Else
            Console.ForegroundColor = ConsoleColor.Red
            Console.WriteLine("    Can not start service {0}", service.ServiceName)
            Console.WriteLine("    Service state {0}", service.Status)

        End If
    End Sub

    Public Shared Sub StopService()
        Dim service As ServiceController = GetService()
        If service IsNot Nothing Then
            StopService(service, DefaultTimeOut)
        End If
    End Sub

    Public Shared Sub StopService(service As ServiceController, timeout As Integer)
        Console.WriteLine()
        ' CanStop comes from the controller, so a service that does not accept stop requests takes
        ' the red branch.
        If service.CanStop Then
            Console.ForegroundColor = ConsoleColor.Green
            Console.WriteLine("    Stoping service {0} ...", service.ServiceName)
            service.Stop()
            ' Same timeout rule as StartService: a positive value means seconds with a
            ' TimeoutException on expiry, otherwise there is no limit.
            If timeout > 0 Then
                service.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(timeout))
            Else
                service.WaitForStatus(ServiceControllerStatus.Stopped)
            End If
            Console.WriteLine()
            Console.WriteLine("    Service is stopped.")
        Else
            Console.ForegroundColor = ConsoleColor.Red
            Console.WriteLine("    Can not stop service {0}", service.ServiceName)
            Console.WriteLine("    Service state {0}", service.Status)

        End If
    End Sub


    Public Shared Sub RestartService()
        Dim service As ServiceController = GetService()
        If service IsNot Nothing Then
            RestartService(service, DefaultTimeOut)
        End If
    End Sub

    Public Shared Sub RestartService(service As ServiceController, timeout As Integer)
        ' An already stopped service skips the stop. WaitForStatus refreshes the controller, so
        ' after a successful stop StartService reads Stopped; if the stop was refused,
        ' StartService sees another state and reports that it cannot start.
        If service.Status <> ServiceControllerStatus.Stopped Then
            StopService(service, timeout)
        End If
        StartService(service, timeout)
    End Sub

    Public Shared Sub PauseService()
        Dim service As ServiceController = GetService()
        If service IsNot Nothing Then
            PauseService(service, DefaultTimeOut)
        End If
    End Sub

    Public Shared Sub PauseService(service As ServiceController, timeout As Integer)
        Console.WriteLine()
        ' Gated on whether the service accepts pause and continue, not on its current state.
        If service.CanPauseAndContinue Then
            Console.ForegroundColor = ConsoleColor.Green
            Console.WriteLine("    Pausing service '{0}' ...", service.ServiceName)
            service.Pause()
            If timeout > 0 Then
                service.WaitForStatus(ServiceControllerStatus.Paused, TimeSpan.FromSeconds(timeout))
            Else
                service.WaitForStatus(ServiceControllerStatus.Paused)
            End If
            Console.WriteLine()
            Console.WriteLine("    Service is paused.")
        Else
            Console.ForegroundColor = ConsoleColor.Red
            Console.WriteLine("    Can not pause service '{0}'", service.ServiceName)
            Console.WriteLine("    Service state {0}", service.Status)

        End If
    End Sub

    Public Shared Sub ContinueService()
        Dim service As ServiceController = GetService()
        If service IsNot Nothing Then
            ContinueService(service, DefaultTimeOut)
        End If
    End Sub

    Public Shared Sub ContinueService(service As ServiceController, timeout As Integer)
        Console.WriteLine()
        ' Same gate as PauseService; the wait target is Running because a continued service
        ' returns to Running rather than to a separate status.
        If service.CanPauseAndContinue Then
            Console.ForegroundColor = ConsoleColor.Green
            Console.WriteLine("    Continuing service '{0}' ...", service.ServiceName)
            service.Continue()
            If timeout > 0 Then
                service.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(timeout))
            Else
                service.WaitForStatus(ServiceControllerStatus.Running)
            End If
            Console.WriteLine()
            Console.WriteLine("    Service is Continued.")
        Else
            Console.ForegroundColor = ConsoleColor.Red
            Console.WriteLine("    Can not Continue service '{0}'", service.ServiceName)
            Console.WriteLine("    Service state {0}", service.Status)

        End If
    End Sub

    ''' <summary>
    ''' installutil's result reaches the user only through this printed text.
    ''' </summary>
    Public Shared Sub InstallService()
        Console.WriteLine()
        Console.WriteLine("    Service is installing ...")
        Console.WriteLine(CallInstallUtil(InstallutilInstallArgs()))
    End Sub


    Public Shared Sub UninstallService()
        Console.WriteLine()
        Console.WriteLine("    Service is uninstalling ...")
        Console.WriteLine(CallInstallUtil(InstallutilUninstallArgs()))
    End Sub

    ''' <summary>
    ''' Runs installutil.exe from the directory of the CLR this process is running on, with a hidden
    ''' window and captured standard output, and returns that text for the caller to print.
    ''' </summary>
    Private Shared Function CallInstallUtil(installUtilArguments As String) As String
        Using runProc As Process = New Process()
            Dim runTimeDir As String = System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory()
            runProc.StartInfo.FileName = IO.Path.Combine(runTimeDir, "installutil.exe")
            runProc.StartInfo.Arguments = installUtilArguments
            runProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            runProc.StartInfo.RedirectStandardOutput = True
            ' Redirecting standard output requires UseShellExecute to be False.
            runProc.StartInfo.UseShellExecute = False
            runProc.Start()
            ' Reading to the end before WaitForExit keeps the child from blocking on a full output
            ' pipe while this process waits for it to exit.
            Dim output As String = runProc.StandardOutput.ReadToEnd()
            runProc.WaitForExit()
            Return output
        End Using
    End Function

    Private Shared Function InstallutilInstallArgs() As String
        ' A full result looks like:  /account="1" /name="ValtaTroAgentSvc" "<base>ValtaTro.Service.exe"
        ' /LogFile="InstallLog.txt".
        Dim args As String = " /account=""" & Convert.ToString(CInt(ServiceAccountType)) & """"

        ' With the current constants this check and the log path check both pass; an empty name
        ' would drop /name and a blank log path would drop /LogFile.
        If ServiceName <> "" Then
            args = args & " /name=""" & ServiceName & """"
        End If

        ' Quoted so that a base directory containing spaces stays a single argument.
        args = args & " """ & IO.Path.Combine(ServiceFilePath, ServiceFileName) & """"

        If InstallLogFilePath.Trim() <> "" Then
            args = args & " /LogFile=""" & InstallLogFilePath & """"
        End If

        Return args

    End Function

    Private Shared Function InstallutilUninstallArgs() As String
        ' Same layout as the install line, with /u in place of /account; the extra spaces this
        ' leaves are ignored when the command line is split into arguments.
        Dim args As String = " /u "

        If ServiceName <> "" Then
            args = args & " /name=""" & ServiceName & """"
        End If

        args = args & " """ & IO.Path.Combine(ServiceFilePath, ServiceFileName) & """"

        If InstallLogFilePath.Trim() <> "" Then
            args = args & " /LogFile=""" & InstallLogFilePath & """"
        End If

        Return args

    End Function

    ''' <summary>
    ''' The numeric value of a member is what InstallutilInstallArgs writes into /account.
    ''' </summary>
    Public Enum WindowsServiceAccountType
        ''' <summary>
        ''' Service runs in a security context using the local service account on the computer.
        ''' </summary>
        LocalService = 0

        ''' <summary>
        ''' Service runs in the Local System security context on the computer administered.
        ''' </summary>
        LocalSystem = 1

        ''' <summary>
        ''' Service runs in a security context of a user defined.
        ''' </summary>
        User = 2
    End Enum


End Class
