' Stand-in for the Windows Service Control Manager, which Mono does not implement: the members of
' System.ServiceProcess that the Manager calls. Its table of installed services is services.txt
' beside this assembly, one NAME=PATH line a service (PATH: the service's executable), written
' where installutil would register the service. A service runs under mono-service with the lock
' file NAME.lock beside the table; it is Running while that process lives, else Stopped. Pause and
' continue are not offered.
Imports System.IO
Imports System.Threading

Namespace System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        Running = 4
        Paused = 7
    End Enum

    Public Enum ServiceType
        Win32OwnProcess = 16
    End Enum

    Public Class TimeoutException
        Inherits SystemException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ServiceController
        Private Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(ServiceController).Assembly.Location)
        Private ReadOnly executable As String

        Public ReadOnly Property ServiceName As String
        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property ServiceType As ServiceType = ServiceType.Win32OwnProcess
        Public ReadOnly Property CanPauseAndContinue As Boolean = False

        Private Sub New(name As String, executable As String)
            ServiceName = name
            DisplayName = name
            Me.executable = executable
        End Sub

        ''' <summary>
        ''' The services of the table; none without one.
        ''' </summary>
        Public Shared Function GetServices() As ServiceController()
            Dim table As String = Path.Combine(Folder, "services.txt")
            If Not File.Exists(table) Then Return {}
            Return File.ReadAllLines(table).Where(Function(line) line.Contains("=")).
                Select(Function(line) New ServiceController(line.Split("="c)(0).Trim(), line.Substring(line.IndexOf("="c) + 1).Trim())).ToArray()
        End Function

        Private ReadOnly Property LockFile As String
            Get
                Return Path.Combine(Folder, ServiceName & ".lock")
            End Get
        End Property

        ''' <summary>
        ''' The mono-service process of the service, or Nothing when it does not run.
        ''' </summary>
        Private Function HostProcess() As Process
            Try
                Dim host As Process = Process.GetProcessById(CInt(File.ReadAllText(LockFile).Trim()))
                Return If(host.HasExited, Nothing, host)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                Return If(HostProcess() Is Nothing, ServiceControllerStatus.Stopped, ServiceControllerStatus.Running)
            End Get
        End Property

        Public ReadOnly Property CanStop As Boolean
            Get
                Return Status = ServiceControllerStatus.Running
            End Get
        End Property

        Public Sub Start()
            If File.Exists(LockFile) AndAlso HostProcess() Is Nothing Then File.Delete(LockFile)
            Process.Start(New ProcessStartInfo("mono-service", $"-l:""{LockFile}"" -d:""{Path.GetDirectoryName(executable)}"" ""{executable}""") With {.UseShellExecute = False}).WaitForExit()
        End Sub

        ''' <summary>
        ''' Sends the service SIGTERM and waits for it to end.
        ''' </summary>
        Public Sub [Stop]()
            Dim host As Process = HostProcess()
            If host Is Nothing Then Return
            Process.Start("kill", $"-TERM {host.Id}").WaitForExit()
            host.WaitForExit()
        End Sub

        Public Sub Pause()
            Throw New InvalidOperationException($"{ServiceName} can't be paused.")
        End Sub

        Public Sub [Continue]()
            Throw New InvalidOperationException($"{ServiceName} can't be continued.")
        End Sub

        Public Sub WaitForStatus(desiredStatus As ServiceControllerStatus)
            WaitForStatus(desiredStatus, TimeSpan.MaxValue)
        End Sub

        Public Sub WaitForStatus(desiredStatus As ServiceControllerStatus, timeout As TimeSpan)
            Dim watch As Stopwatch = Stopwatch.StartNew()
            While Status <> desiredStatus
                If watch.Elapsed > timeout Then Throw New TimeoutException($"{ServiceName} is not {desiredStatus} after {timeout}.")
                Thread.Sleep(250)
            End While
        End Sub
    End Class

End Namespace
